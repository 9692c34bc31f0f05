/*
 * Draws an arrow as a cylinder shaft plus an arrowhead in one colour. The shaft runs from a start
 * point along a vector, and the head sits at the tip, start plus vector. Positions come either
 * from XML through UpdateVisual or directly through SetPosition.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using System.Timers;
using System.Windows.Threading;
using Primitive3DSurfaces;
using System.Xml.Linq;

namespace Workspace
{
    public class Vector : Base3D
    {
        private Cylinder m_Line;
        private ArrowHead m_Hat;
        public Vector(string name, string RGBColor, ref ModelVisual3D v3d)
            : base(ref v3d, name)
        {
            // The shaft gets half of s_LastUsedRadius and the head the full value, which is 10 and
            // 20 with the default of 20.
            m_Line = new Cylinder(name, RGBColor, ref v3d, s_LastUsedRadius / 2.0);
            m_Hat = new ArrowHead(name, RGBColor, ref v3d, s_LastUsedRadius);
        }
        public override void Show()
        {
            m_Line.Show();
            m_Hat.Show();
        }
        public override void Hide()
        {
            m_Line.Hide(); m_Hat.Hide();
        }
        /// <summary>
        /// The arrowhead's position is reported as the arrow's position.
        /// </summary>
        public override Point3D GetPosition()
        {
            return m_Hat.GetPosition();
        }
        public override void UpdateVisual(XElement xe)
        {
            try
            {
                Vector3D vec = new Vector3D(ParseDouble(xe.Attribute("X").Value),
                ParseDouble(xe.Attribute("Y").Value), ParseDouble(xe.Attribute("Z").Value));
                // A vector without a Point child has no start, so it is hidden rather than drawn.
                if (xe.Element("Point") != null)
                {
                    Point3D pt = new Point3D(ParseDouble(xe.Element("Point").Attribute("X").Value),
                        ParseDouble(xe.Element("Point").Attribute("Y").Value), ParseDouble(xe.Element("Point").Attribute("Z").Value));
                    m_Line.SetPosition(pt, vec); m_Hat.SetPosition(pt + vec, vec);
                }
                else
                {
                    Hide();
                }
            }
            catch
            {
                Hide();
            }
        }
        public void SetPosition(Point3D pt, Vector3D vec)
        {
            m_Line.SetPosition(pt, vec); m_Hat.SetPosition(pt + vec, vec);
        }
    }
}
