/*
 * Draws a cone scaled evenly by radius, placed at a point and turned so its local +Y axis points
 * along a given direction; each SetPosition call moves it, turns it and shows it.
 */
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using Primitive3DSurfaces;
using System.Windows;

namespace Workspace
{
  public class ArrowHead : WithPrimitive3D
  {
    private Cone3D m_Cone = new Cone3D();

    public ArrowHead(string name, string RGBColor, ref ModelVisual3D v3d, double radius) : base(ref v3d, name, RGBColor, 255)
    {
      m_Rot.Rotation = new AxisAngleRotation3D();
      m_Scale.ScaleX = radius;
      m_Scale.ScaleY = radius;
      m_Scale.ScaleZ = radius;
    }

    protected override Primitive3D Get3DPrimitive()
    {
      return m_Cone;
    }

    public void SetPosition(Point3D p, Vector3D v)
    {
      m_Trans.OffsetX = p.X;
      m_Trans.OffsetY = p.Y;
      m_Trans.OffsetZ = p.Z;

      v.Normalize();

      // The axis is Y × v and the angle is the angle between Y and v, so the rotation carries +Y
      // onto v; for v = (1,0,0) the axis is (0,0,-1) and the angle is 90 degrees.
      Vector3D axis = new Vector3D();
      axis.X = v.Z;
      axis.Z = -v.X;
      // v along -Y leaves a zero axis, which turns nothing; any axis across Y turns it by 180.
      if (axis.LengthSquared == 0)
        axis.X = 1;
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
