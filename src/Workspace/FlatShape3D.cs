/*
 * Draws flat shapes placed by a centre and a normal. The abstract base sizes the shape, moves it
 * to the centre and tilts it from +Z onto the normal, after a first turn about Z that follows the
 * normal's XY direction. The transparent disc adds a turn about the normal so that it faces a
 * given direction. The transparent rectangle is driven from XML as a large plane, and the textured
 * rectangle takes its height from its image when none is given.
 */
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using Primitive3DSurfaces;
using System.Windows;

namespace Workspace
{
  public abstract class FlatShape3D : WithPrimitive3D
  {
    /// <summary>
    /// Both rotations get axis-angle values here because SetPosition only sets their Axis and Angle
    /// properties and needs them to exist.
    /// </summary>
    public FlatShape3D(string name, string colour, byte transparency, ref ModelVisual3D v3d) : base(ref v3d, name, colour, transparency)
    {
      m_PreRot.Rotation = new AxisAngleRotation3D();
      m_Rot.Rotation = new AxisAngleRotation3D();

      Show();
    }

    public virtual void SetPosition(double width, double height, Point3D center, Vector3D normal)
    {
      // With no XY component the normal lies along Z, and the turn about Z keeps whatever value it
      // had before.
      if (normal.X != 0 || normal.Y != 0)
      {
        // AngleBetween gives an unsigned angle from 0 to 180, so the sign comes from normal.X; for
        // normal (1,0,0) the angle is 90 and becomes -90, which turns +Y onto +X.
        double angle = Vector3D.AngleBetween(new Vector3D(0, 1, 0), new Vector3D(normal.X, normal.Y, 0));
        if (normal.X > 0)
          angle = -angle;

        Vector3D axis = new Vector3D(0, 0, 1);
        m_PreRot.Rotation.SetValue(AxisAngleRotation3D.AxisProperty, axis);
        m_PreRot.Rotation.SetValue(AxisAngleRotation3D.AngleProperty, angle);
      }

      m_Scale.ScaleX = width;
      m_Scale.ScaleY = height;

      m_Trans.OffsetX = center.X;
      m_Trans.OffsetY = center.Y;
      m_Trans.OffsetZ = center.Z;

      // The main rotation turns +Z onto the normal about Z × normal, centred on the shape's
      // centre.
      Vector3D rotAxis = Vector3D.CrossProduct(new Vector3D(0, 0, 1), normal);

      m_Rot.CenterX = center.X;
      m_Rot.CenterY = center.Y;
      m_Rot.CenterZ = center.Z;
      double rotAngle = Vector3D.AngleBetween(new Vector3D(0, 0, 1), normal);


      m_Rot.Rotation.SetValue(AxisAngleRotation3D.AxisProperty, rotAxis);
      m_Rot.Rotation.SetValue(AxisAngleRotation3D.AngleProperty, rotAngle);
    }
  }

  public class TransparentDisc : FlatShape3D
  {
    private FlatDisc3D m_Disc = new FlatDisc3D();
    public TransparentDisc(string name, string colour, ref ModelVisual3D v3d) : base(name, colour, 192, ref v3d)
    {
      m_PostRot.Rotation = new AxisAngleRotation3D();
    }

    public void SetPosition(double width, double height, Point3D center, Vector3D normal, Vector3D direction)
    {
      SetPosition(width, height, center, normal);

      m_PostRot.CenterX = center.X;
      m_PostRot.CenterY = center.Y;
      m_PostRot.CenterZ = center.Z;

      // axis1 is the part of -Z that lies in the disc's plane, and axis2 lies in that plane at
      // right angles to it; the atan2 of direction's components along them gives the turn about
      // the normal. For normal (1,0,0), axis1 is (0,0,-1), axis2 is (0,-1,0), and direction
      // (0,0,-1) gives 90 degrees.
      Vector3D axis1 = Vector3D.CrossProduct(normal, Vector3D.CrossProduct(new Vector3D(0, 0, -1), normal));
      Vector3D axis2 = Vector3D.CrossProduct(axis1, normal);
      axis1.Normalize();
      axis2.Normalize();

      double normalAngle = (System.Math.Atan2(direction.X * axis1.X + direction.Y * axis1.Y + direction.Z * axis1.Z,
                                              direction.X * axis2.X + direction.Y * axis2.Y + direction.Z * axis2.Z) * 180.0) / System.Math.PI;
      m_PostRot.Rotation.SetValue(AxisAngleRotation3D.AxisProperty, normal);
      m_PostRot.Rotation.SetValue(AxisAngleRotation3D.AngleProperty, normalAngle);
    }

    protected override Primitive3D Get3DPrimitive()
    {
      return m_Disc;
    }
  }

  public class TransparentRectangle : FlatShape3D
  {
    private DoubleSidedRect3D m_Rect = new DoubleSidedRect3D(); //since rectangles are reps for planes, they should be quite huge

    public TransparentRectangle(string name, string colour, ref ModelVisual3D v3d) : base(name, colour, 192, ref v3d)
    {
    }

    public override void UpdateVisual(System.Xml.Linq.XElement xe)
    {
      System.Xml.Linq.XElement point = xe.Element("Point");
      System.Xml.Linq.XElement vector = xe.Element("Vector");
      // Both the Point and Vector children are needed, each with X, Y and Z attributes; if either
      // child is absent the plane is hidden, and its size is always 2000 by 2000.
      if (point != null && vector != null)
      {
        Vector3D normal = new Vector3D(ParseDouble(vector.Attribute("X").Value), ParseDouble(vector.Attribute("Y").Value), ParseDouble(vector.Attribute("Z").Value));
        Point3D center = new Point3D(ParseDouble(point.Attribute("X").Value), ParseDouble(point.Attribute("Y").Value), ParseDouble(point.Attribute("Z").Value));
        SetPosition(2000, 2000, center, normal);
      }
      else
        Hide();
    }

    protected override Primitive3D Get3DPrimitive()
    {
      return m_Rect;
    }
  }

  public class TexturedRectangle : FlatShape3D
  {
    private Rectangle3D m_Rect = new Rectangle3D();
    public double m_AspectRatio = 1;
    public TexturedRectangle(string name, string textureImagePath, ref ModelVisual3D v3d) : base(name, "0 0 0", 255, ref v3d)
    {
      System.Windows.Media.Imaging.BitmapImage bmp = new System.Windows.Media.Imaging.BitmapImage(new System.Uri(textureImagePath, System.UriKind.Absolute));
      // This is height over width, so a 400 by 300 image gives 0.75.
      m_AspectRatio = bmp.Height / bmp.Width;
      m_Rect.Material = new DiffuseMaterial(new ImageBrush(bmp));

      Show();
    }

    public override void SetPosition(double width, double height, Point3D center, Vector3D normal)
    {
      // A height of 0 means the height comes from the image, so width 100 with a ratio of 0.75
      // gives height 75.
      base.SetPosition(width, height == 0 ? width * m_AspectRatio : height, center, normal);
    }

    protected override Primitive3D Get3DPrimitive()
    {
      return m_Rect;
    }
  }
}
