/*
 * Draws an angle around an axis from XML. It uses three yellow Vector arrows, one for each of the
 * two arms and one for the axis, plus a translucent disc spanning the angle. UpdateVisual reads
 * the Value attribute and three Vector elements. It places every part at the point carried by the
 * third Vector's Point child and sizes the disc to the shorter arm. The disc's span is set through
 * the static FlatDisc3D.s_Degrees immediately before each disc is constructed, and malformed input
 * hides the whole group.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using System.Timers;
using System.Windows.Threading;
using System.Xml.Linq;
using Primitive3DSurfaces;

namespace Workspace
{
    public class AngleAroundAxis : Base3D
    {
        private Vector m_Axis;
        private Vector m_MainDirection;
        private Vector m_SecondDirection;
        private TransparentDisc m_Angle;
        // The span the disc was built with, read from FlatDisc3D.s_Degrees as GenerateVisual set it.
        private double m_Degrees = FlatDisc3D.s_Degrees;
        public AngleAroundAxis(string name, ref ModelVisual3D v3d) : base(ref v3d, name)
        {
            m_Axis = new Vector(name, "255 255 0", ref v3d);
            m_MainDirection = new Vector(name, "255 255 0", ref v3d);
            m_SecondDirection = new Vector(name, "255 255 0", ref v3d);
            m_Angle = new TransparentDisc(name, "255 255 0", ref v3d);
        }
        public override void Hide()
        {
            m_Axis.Hide();
            m_MainDirection.Hide();
            m_SecondDirection.Hide();
            m_Angle.Hide();
        }
        public override void Show()
        {
            m_Axis.Show();
            m_MainDirection.Show();
            m_SecondDirection.Show();
            m_Angle.Show();
        }
        public override Point3D GetPosition()
        {
            // The axis arrow's position is reported as the position of the whole angle.
            return m_Axis.GetPosition();
        }
        public override void UpdateVisual(XElement xe)
        {
            try
            {
                double AngleValue = ParseDouble(xe.Attribute("Value").Value);
                // The disc's span is fixed when it is built, so a changed angle builds a new disc.
                if (AngleValue != m_Degrees)
                {
                    m_Angle.Hide();
                    // Updating both the static and the field keeps the next comparison against the
                    // value this disc was built with; the test is exact, so 45 to 45.0001 already
                    // rebuilds.
                    FlatDisc3D.s_Degrees = m_Degrees = AngleValue;
                    // The replacement disc is attached to the same parent ModelVisual3D the group
                    // was constructed with.
                    m_Angle = new TransparentDisc(m_Name, "255 255 0", ref m_Parent);
                }
                IEnumerable<XElement> xVector = xe.Elements("Vector");
                if (xVector.Count() == 3)
                {
                    Vector3D vec1 = GetVectorFromXML(xVector.ElementAt(0));
                    Vector3D vec2 = GetVectorFromXML(xVector.ElementAt(1));
                    // The axis is drawn at a fixed length of 200 along the third vector's
                    // direction, whatever its input length.
                    Vector3D vec3 = GetVectorFromXML(xVector.ElementAt(2)); vec3.Normalize(); vec3 *= 200;
                    // The Point child of the third vector is the shared origin; if it is missing,
                    // the call throws and the catch hides everything.
                    Point3D pt = GetPointFromXML(xVector.ElementAt(2).Element("Point"));
                    // The radius is the shorter arm, so arms of length 50 and 30 give a radius of
                    // 30.
                    double radius = vec1.Length;
                    if (vec2.Length < radius)
                        radius = vec2.Length;
                    m_MainDirection.SetPosition(pt, vec1); m_SecondDirection.SetPosition(pt, vec2);
                    m_Axis.SetPosition(pt, vec3);
                    m_Angle.SetPosition(radius, radius, pt, vec3, vec1);
                }
                else
                    Hide();
            }
            catch
            {
                Hide();
            }
        }
    }
}
