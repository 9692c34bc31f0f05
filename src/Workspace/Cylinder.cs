/*
 * Draws a cylinder whose radius is fixed at construction; each SetPosition call stretches, centres
 * and turns it to span from p to p + v, then shows it.
 */
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using Primitive3DSurfaces;
using System.Windows;

namespace Workspace
{
  public class Cylinder : WithPrimitive3D
  {
    private Cylinder3D m_Cylinder = new Cylinder3D();

    public Cylinder(string name, string RGBColor, ref ModelVisual3D v3d, double radius) : base(ref v3d, name, RGBColor, 255)
    {
      m_Rot.Rotation = new AxisAngleRotation3D();
      m_Scale.ScaleX = radius;
      m_Scale.ScaleZ = radius;
    }

    protected override Primitive3D Get3DPrimitive()
    {
      return m_Cylinder;
    }

    public void SetPosition(Point3D p, Vector3D v)
    {
      // The centre is the midpoint p + v/2 and ScaleY is half of |v|; for p = (0,0,0) and v =
      // (0,10,0) the offset is (0,5,0) and ScaleY is 5.
      m_Trans.OffsetX = p.X + v.X / 2;
      m_Trans.OffsetY = p.Y + v.Y / 2;
      m_Trans.OffsetZ = p.Z + v.Z / 2;

      m_Scale.ScaleY = v.Length / 2;

      v.Normalize();

      Vector3D axis = new Vector3D();
      axis.X = v.Z;
      axis.Z = -v.X;
      double angle = (System.Math.Acos(v.Y) * 180.0) / System.Math.PI;
      m_Rot.CenterX = m_Trans.OffsetX;
      m_Rot.CenterY = m_Trans.OffsetY;
      m_Rot.CenterZ = m_Trans.OffsetZ;

      m_Rot.Rotation.SetValue(AxisAngleRotation3D.AxisProperty, axis);
      m_Rot.Rotation.SetValue(AxisAngleRotation3D.AngleProperty, angle);

      Show();
    }
  }
}
