/*
 * Visualises an Euler-angle rotation as three red, green and blue axis arrows, each paired with a
 * translucent disc for one angle. The constructor builds the discs with spans from the element's
 * X, Y and Z attributes, setting the shared FlatDisc3D.s_Degrees before each one. UpdateVisual
 * picks three axis rows, according to the Order attribute, out of a 3x3 rotation given as nine
 * numbers, then chains the turns. The second and third axes are turned about the first by the X
 * angle, and the third is turned again about the second by the Y angle. RotateAboutVector performs
 * each turn with an axis-angle matrix.
 */
using System;
using System.Collections.Generic;
using System.Linq;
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
    public class EulerAngle : Base3D
    {
        private TransparentDisc m_Angle1;
        private TransparentDisc m_Angle2;
        private TransparentDisc m_Angle3;
        private Vector m_Axis1;
        private Vector m_Axis2;
        private Vector m_Axis3;
        public EulerAngle(string name, ref ModelVisual3D v3d, XElement xe)
            : base(ref v3d, name)
        {
            // Once the constructor finishes, s_Degrees is left holding the Z value.
            FlatDisc3D.s_Degrees = ParseDouble(xe.Attribute("X").Value);
            m_Angle1 = new TransparentDisc(name, "255 0 0", ref v3d);
            FlatDisc3D.s_Degrees = ParseDouble(xe.Attribute("Y").Value);
            m_Angle2 = new TransparentDisc(name, "0 255 0", ref v3d);
            FlatDisc3D.s_Degrees = ParseDouble(xe.Attribute("Z").Value);
            m_Angle3 = new TransparentDisc(name, "0 0 255", ref v3d);
            m_Axis1 = new Vector(name, "255 0 0", ref v3d);
            m_Axis2 = new Vector(name, "0 255 0", ref v3d);
            m_Axis3 = new Vector(name, "0 0 255", ref v3d);
        }
        public override void Show()
        {
            m_Angle1.Show(); m_Angle2.Show(); m_Angle3.Show();
            m_Axis1.Show(); m_Axis2.Show(); m_Axis3.Show();
        }
        public override void Hide()
        {
            m_Angle1.Hide(); m_Angle2.Hide(); m_Angle3.Hide();
            m_Axis1.Hide(); m_Axis2.Hide(); m_Axis3.Hide();
        }
        public override Point3D GetPosition()
        {
            return m_Axis1.GetPosition();
        }

        /// <summary>
        /// Rotates vector by deg degrees around axis, using the Rodrigues matrix for an
        /// unnormalised axis; a zero-length axis divides by zero. Example: (1,0,0) about (0,0,1) by
        /// 90 gives (0,1,0).
        /// </summary>
        private Vector3D RotateAboutVector(Vector3D vector, Vector3D axis, double deg)
        {
            // Math.Cos and Math.Sin take radians, so the degrees are converted first.
            deg = Math.PI * deg / 180.0;
            // abc is the squared axis length and SSqrt the length. Dividing every entry by abc and
            // scaling the sine terms by SSqrt equals using the unit axis, so the axis length does
            // not change the result.
            double abc = axis.LengthSquared;
            double SSqrt = axis.Length;
            double CosT = Math.Cos(deg);
            double SinT = Math.Sin(deg);
            double A = axis.X;
            double B = axis.Y;
            double C = axis.Z;
            double A2 = A * A;
            double B2 = B * B;
            double C2 = C * C;
            // Entries are laid out for a row vector, because Vector3D.Multiply computes vector
            // times matrix; the first row is therefore the image of the X unit vector. The fourth
            // row and column are identity and carry no translation.
            Matrix3D matR = new Matrix3D(
               ((A2 + (B2 + C2) * CosT) / abc),
               ((A * B * (1 - CosT) + C * SSqrt * SinT) / abc),
               ((A * C * (1 - CosT) - B * SSqrt * SinT) / abc),
               0.0,
               ((A * B * (1 - CosT) - C * SSqrt * SinT) / abc),
               ((B2 + (A2 + C2) * CosT) / abc),
               ((B * C * (1 - CosT) + A * SSqrt * SinT) / abc),
               0.0,
               ((A * C * (1 - CosT) + B * SSqrt * SinT) / abc),
               ((B * C * (1 - CosT) - A * SSqrt * SinT) / abc),
               ((C2 + (A2 + B2) * CosT) / abc),
               0.0,
               0.0, 0.0, 0.0, 1.0);
            return (Vector3D.Multiply(vector, matR));
        }

        public override void UpdateVisual(XElement xe)
        {
            try
            {
                // Below, the X value turns the frame about the first axis and the Y value about
                // the second.
                double YawValue = ParseDouble(xe.Attribute("X").Value);
                double PitchValue = ParseDouble(xe.Attribute("Y").Value);
                double RollValue = ParseDouble(xe.Attribute("Z").Value);
                string order = xe.Attribute("Order").Value;
                // The indices select rows 0 to 2 of the rotation matrix. The defaults (yaw 0, roll
                // 1, pitch 2) remain for any Order value not matched below.
                int yaw = 0;
                int pitch = 2;
                int roll = 1;
                // As an example, Order "ZXY" takes yaw from row 1, pitch from row 0 and roll from
                // row 2.
                switch (order)
                {
                    case "XZY":
                        yaw = 0;
                        roll = 2;
                        pitch = 1;
                        break;
                    case "YXZ":
                        yaw = 1;
                        roll = 0;
                        pitch = 2;
                        break;
                    case "YZX":
                        yaw = 2;
                        roll = 0;
                        pitch = 1;
                        break;
                    case "ZXY":
                        yaw = 1;
                        roll = 2;
                        pitch = 0;
                        break;
                    case "ZYX":
                        yaw = 2;
                        roll = 1;
                        pitch = 0;
                        break;
                }
                IEnumerable<XElement> xSegments = xe.Elements("Segment");
                // Exactly two Segment children are required, otherwise everything is hidden; the
                // position comes from the first segment's Point.
                if (xSegments.Count() == 2)
                {
                    Point3D pos = new Point3D(ParseDouble(xSegments.ElementAt(0).Element("Point").Attribute("X").Value), 
                        ParseDouble(xSegments.ElementAt(0).Element("Point").Attribute("Y").Value), ParseDouble(xSegments.ElementAt(0).Element("Point").Attribute("Z").Value));
                    // Each Rotation value must be nine numbers separated by single spaces. Row i
                    // occupies entries 3i to 3i+2, so yaw 1 reads v1[3], v1[4] and v1[5]; a
                    // doubled space adds an empty entry and changes the count.
                    string[] v1 = xSegments.ElementAt(0).Element("Rotation").Attribute("Value").Value.Split(' ');
                    string[] v2 = xSegments.ElementAt(1).Element("Rotation").Attribute("Value").Value.Split(' ');
                    // If either string lacks nine entries, nothing is updated and the parts keep
                    // their previous placement, unlike the Segment count check, which hides them.
                    if ((v1.Length == 9)&&(v2.Length == 9))
                    {
                        Vector3D vecYAW = new Vector3D(ParseDouble(v1[yaw * 3]), ParseDouble(v1[yaw * 3 + 1]), ParseDouble(v1[yaw * 3 + 2]));
                        Vector3D vecROL = new Vector3D(ParseDouble(v1[roll * 3]), ParseDouble(v1[roll * 3 + 1]), ParseDouble(v1[roll * 3 + 2]));
                        Vector3D vecPCH = new Vector3D(ParseDouble(v1[pitch * 3]), ParseDouble(v1[pitch * 3 + 1]), ParseDouble(v1[pitch * 3 + 2]));
                        
                        // Arrows and discs are drawn 200 units long, and the first disc spans from
                        // the yaw axis toward the unturned roll axis.
                        m_Axis1.SetPosition(pos, vecYAW * 200);
                        m_Angle1.SetPosition(200, 200, pos, vecYAW * 200, vecROL * 200);
                        // Turning roll and pitch about the yaw axis by the X angle gives the
                        // intermediate frame used for the second arrow and disc.
                        vecROL = RotateAboutVector(vecROL, vecYAW, YawValue);
                        vecPCH = RotateAboutVector(vecPCH, vecYAW, YawValue);
                        
                        m_Axis2.SetPosition(pos, vecROL * 200);
                        m_Angle2.SetPosition(200, 200, pos, vecROL * 200, vecPCH * 200);
                        // Only pitch is turned again, about the already-turned roll axis by the Y
                        // angle; the third disc then spans from it back to the yaw axis.
                        vecPCH = RotateAboutVector(vecPCH, vecROL, PitchValue);

                        m_Axis3.SetPosition(pos, vecPCH * 200);
                        m_Angle3.SetPosition(200, 200, pos, vecPCH * 200, vecYAW * 200);
                    }
                }
                else
                    Hide();
            }
            catch
            {
                // Missing attributes or unparsable numbers land here and hide all six parts.
                Hide();
            }
        }
    }
}
