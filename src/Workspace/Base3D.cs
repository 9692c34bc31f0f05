/*
 * Provides the common base for the scene's 3D visuals. It holds a name and the parent
 * ModelVisual3D, and declares Show, Hide, GetPosition and an XML-driven UpdateVisual for
 * subclasses to override. GenerateVisual is the factory that maps an XML element's local name to
 * the matching visual. Shared helpers parse invariant-culture numbers and X/Y/Z attributes into
 * WPF points and vectors.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using System.Windows.Shapes;
using System.Timers;
using System.Windows.Threading;
using System.Xml.Linq;
using Primitive3DSurfaces;
using System.Globalization;

namespace Workspace
{
    public abstract class Base3D
    {
        protected string m_Name;
        protected ModelVisual3D m_Parent;
        public abstract void Show();
        public abstract void Hide();
        public abstract Point3D GetPosition();
        public virtual void UpdateVisual(XElement xe)
        {
        }
        /// <summary>
        /// Vector reads this static default thickness when it builds its shaft and arrowhead, so
        /// every instance shares it.
        /// </summary>
        protected static double s_LastUsedRadius = 20.0;
        /// <summary>
        /// The invariant culture makes "1.5" parse the same on any system locale. Text that is not
        /// a number throws FormatException, which the AngleAroundAxis, EulerAngle and Vector
        /// overrides catch and answer by hiding.
        /// </summary>
        protected static double ParseDouble(string s)
        {
            return double.Parse(s, System.Globalization.NumberFormatInfo.InvariantInfo);
        }

        /// <summary>
        /// Unknown element names return null, so callers must check the result. An Angle element's
        /// Value goes into FlatDisc3D.s_Degrees before construction because AngleAroundAxis's
        /// m_Degrees field initializer reads that static, while EulerAngle receives the whole
        /// element for its three angles.
        /// </summary>
        public static Base3D GenerateVisual(XElement xe, string name, ref ModelVisual3D v3d)
        {
            if (xe.Name.LocalName == "Line")
                return new Line(name, "255 255 255", ref v3d);
            else if (xe.Name.LocalName == "Segment")
                return new Segment(name, ref v3d);
            else if (xe.Name.LocalName == "Plane")
                return new TransparentRectangle(name, "255 255 255", ref v3d);
            else if (xe.Name.LocalName == "Vector")
                return new Vector(name, "255 255 255", ref v3d);
            else if (xe.Name.LocalName == "Point")
                return new Marker(name, "255 255 255", ref v3d);
            else if (xe.Name.LocalName == "Angle")
            {
                FlatDisc3D.s_Degrees = ParseDouble(xe.Attribute("Value").Value);
                return new AngleAroundAxis(name, ref v3d);
            }
            else if (xe.Name.LocalName == "EulerAngle")
                return new EulerAngle(name, ref v3d, xe);
            return null;
        }
        protected Base3D(ref ModelVisual3D v3d, string Name)
        {
            m_Parent = v3d;
            m_Name = Name;
        }
        public override string ToString()
        {
            return m_Name;
        }
        /// <summary>
        /// A string argument matches by name, so Equals("A1") is true for a visual named A1; any
        /// other argument compares by reference.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj is string)
                return ((string)obj == m_Name);
            else
                return (obj == this);
        }
        /// <summary>
        /// Here and in GetPointFromXML, a missing X, Y or Z attribute makes .Value throw
        /// NullReferenceException, which is left to the caller's own try/catch.
        /// </summary>
        protected Vector3D GetVectorFromXML(XElement xe)
        {
            return new Vector3D()
            {
                X = ParseDouble(xe.Attribute("X").Value),
                Y = ParseDouble(xe.Attribute("Y").Value),
                Z = ParseDouble(xe.Attribute("Z").Value)
            };
        }
        protected Point3D GetPointFromXML(XElement xe)
        {
            return new Point3D()
            {
                X = ParseDouble(xe.Attribute("X").Value),
                Y = ParseDouble(xe.Attribute("Y").Value),
                Z = ParseDouble(xe.Attribute("Z").Value)
            };
        }
    }
}
