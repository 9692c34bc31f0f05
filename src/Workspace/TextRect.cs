/*
 * Draws a box that shows text on its surface. SetText renders the string in a text block and sizes
 * the box from the block's measured size. SetPosition moves the box and turns its +Y axis along a
 * direction before showing it.
 */
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using System.Windows;
using Primitive3DSurfaces;

namespace Workspace
{
  public class TextRect : WithPrimitive3D
  {
    public TextRect(string name, string RGBColor, ref ModelVisual3D v3d) : base(ref v3d, name, RGBColor, 255)
    {
      m_Rot.Rotation = new AxisAngleRotation3D();
      // SetText later replaces this ScaleZ with a value taken from the text's height.
      m_Scale.ScaleZ = 50;
    }

    private TextBox3D m_TB = new TextBox3D();

    public void SetText(string text, double scale)
    {
      TextBlock tb = new TextBlock();

      tb.Foreground = new SolidColorBrush(Color.FromRgb(0, 0, 0));
      tb.Background = new SolidColorBrush(m_Colour);
      tb.FontFamily = new FontFamily("Arial");
      tb.FontSize = 48;
      tb.Text = text;
      // Measuring against unbounded space gives the text's own size; with scale 0.1, a 200 by 56
      // measure gives ScaleY 20 and ScaleZ 5.6.
      Size s = new Size(double.PositiveInfinity, double.PositiveInfinity);
      tb.Measure(s);
      s = tb.DesiredSize;


      DiffuseMaterial mat = new DiffuseMaterial();
      mat.Brush = new VisualBrush(tb);
      m_TB.Material = mat;

      m_Scale.ScaleY = s.Width * scale;
      m_Scale.ScaleZ = s.Height * scale;
    }

    protected override Primitive3D Get3DPrimitive()
    {
      return m_TB;
    }

    public void SetPosition(Point3D p, Vector3D v)
    {
      m_Trans.OffsetX = p.X;
      m_Trans.OffsetY = p.Y;
      m_Trans.OffsetZ = p.Z;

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
