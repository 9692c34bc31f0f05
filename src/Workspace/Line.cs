/*
 * Draws a line as a marker at a point plus an arrow starting at that same point, both in one
 * colour, positioned from the Point and Vector children of the XML.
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

namespace Workspace
{
    public class Line : Base3D
    {
        private Marker m_Marker;
        private Vector m_Line;
        public Line(string Name, string RGBColor, ref ModelVisual3D v3d)
            : base(ref v3d, Name)
        {
            m_Marker = new Marker(Name, RGBColor, ref v3d);
            m_Line = new Vector(Name, RGBColor, ref v3d);
        }
        public override void Show()
        {
            m_Line.Show();
            m_Marker.Show();
        }
        public override void Hide()
        {
            m_Line.Hide(); m_Marker.Hide();
        }
        /// <summary>
        /// The marker's position stands for the whole line.
        /// </summary>
        public override Point3D GetPosition()
        {
            return m_Marker.GetPosition();
        }
        public override void UpdateVisual(XElement xe)
        {
            // There is no try/catch here. A missing child hides the pair, but a missing X, Y or Z
            // attribute or an unparsable number throws to the caller.
            XElement xMarker = xe.Element("Point");
            XElement xVector = xe.Element("Vector");
            if ((xMarker != null) && (xVector != null))
            {
                Vector3D vec = new Vector3D(ParseDouble(xVector.Attribute("X").Value),
                    ParseDouble(xVector.Attribute("Y").Value), ParseDouble(xVector.Attribute("Z").Value));
                Point3D pt = new Point3D(ParseDouble(xMarker.Attribute("X").Value),
                    ParseDouble(xMarker.Attribute("Y").Value), ParseDouble(xMarker.Attribute("Z").Value));
                m_Line.SetPosition(pt, vec); m_Marker.SetPosition(pt.X, pt.Y, pt.Z, false);
            }
            else
                Hide();
        }
    }


}
