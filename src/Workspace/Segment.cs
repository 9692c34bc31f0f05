/*
 * Draws a segment's local frame as an origin marker with three arrows, moved by UpdateVisual from
 * an element holding Rotation, Point and Number children. UpdateVisual parses every value before
 * moving any part, so a parse failure hides the frame without leaving it half updated. A missing
 * child hides it, while a rotation of the wrong size leaves the last pose. Show and Hide act on
 * all four parts together.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using System.Windows.Media.Media3D;
using System.Timers;
using System.Windows.Threading;
using System.Xml.Linq;
using Primitive3DSurfaces;

namespace Workspace
{
    /// <summary>
    /// Body segment frame: an origin point and three axes coloured X red, Y green, Z blue.
    /// </summary>
    public class Segment : Base3D
    {
        private Marker m_Origin;
        private Vector m_XAxis;
        private Vector m_YAxis;
        private Vector m_ZAxis;
        /// <summary>
        /// All four parts attach to the same parent node, and the origin marker is white whatever
        /// the axis colours.
        /// </summary>
        public Segment(string name, ref ModelVisual3D v3d) : base(ref v3d, name)
        {
            m_Origin = new Marker(name, "255 255 255", ref v3d);
            m_XAxis = new Vector(name, "255 0 0", ref v3d);
            m_YAxis = new Vector(name, "0 255 0", ref v3d);
            m_ZAxis = new Vector(name, "0 0 255", ref v3d);
        }
        public override void Show()
        {
            m_Origin.Show();
            m_XAxis.Show();
            m_YAxis.Show();
            m_ZAxis.Show();
        }
        public override void Hide()
        {
            m_Origin.Hide();
            m_XAxis.Hide();
            m_YAxis.Hide();
            m_ZAxis.Hide();
        }
        /// <summary>
        /// The frame's position is the origin marker's, not any arrow tip.
        /// </summary>
        public override Point3D GetPosition()
        {
            return m_Origin.GetPosition();
        }
        public override void UpdateVisual(XElement xe)
        {
            try
            {
                XElement xRotation = xe.Element("Rotation");
                XElement xPoint = xe.Element("Point");
                XElement xNumber = xe.Element("Number");
                // The check runs before any parsing, so an absent child hides the frame instead of
                // throwing.
                if ((xRotation != null)&&(xPoint != null)&&(xNumber != null))
                {
                    // Number gives the length every axis is drawn with.
                    double AxisLength = ParseDouble(xNumber.Attribute("Value").Value);
                    Point3D Origin = new Point3D(); Origin.X = ParseDouble(xPoint.Attribute("X").Value);
                    Origin.Y = ParseDouble(xPoint.Attribute("Y").Value); Origin.Z = ParseDouble(xPoint.Attribute("Z").Value);
                    string[] vals = xRotation.Attribute("Value").Value.Split(' ');
                    // A rotation without nine values is skipped and the previous pose stays on
                    // screen.
                    if (vals.Length == 9)
                    {
                        // The last row and column stay identity, so the matrix only turns the
                        // axes; the origin is applied separately as each arrow's start point.
                        Matrix3D matR = new Matrix3D(ParseDouble(vals[0]), ParseDouble(vals[1]), ParseDouble(vals[2]), 0,
                            ParseDouble(vals[3]), ParseDouble(vals[4]), ParseDouble(vals[5]), 0,
                            ParseDouble(vals[6]), ParseDouble(vals[7]), ParseDouble(vals[8]), 0,
                            0, 0, 0, 1);
                        Vector3D XAxis = new Vector3D(AxisLength, 0, 0);
                        Vector3D YAxis = new Vector3D(0, AxisLength, 0);
                        Vector3D ZAxis = new Vector3D(0, 0, AxisLength);
                        // Row-vector multiplication, so each axis ends up as the matching matrix
                        // row times the length: X becomes (vals[0], vals[1], vals[2]) *
                        // AxisLength.
                        XAxis *= matR; YAxis *= matR; ZAxis *= matR;
                        m_Origin.SetPosition(Origin.X, Origin.Y, Origin.Z, false);
                        // Each arrow starts at the origin and ends at origin plus its rotated
                        // axis: origin (1,0,0) with X axis (50,0,0) puts the head at (51,0,0).
                        m_XAxis.SetPosition(Origin, XAxis);
                        m_YAxis.SetPosition(Origin, YAxis);
                        m_ZAxis.SetPosition(Origin, ZAxis);
                    }
                }
                else
                {
                    Hide();
                }
            }
            catch
            {
                // Reached on a missing attribute or a malformed number in any child, including the
                // nine rotation values.
                Hide();
            }
        }
    }
}
