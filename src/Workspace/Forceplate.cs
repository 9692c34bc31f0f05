/*
 * Draws a textured force plate and a force vector on it. The constructor loads the plate image,
 * adds the plate to the scene and averages the four corners into a plate offset. NewFrameAvailable
 * then stretches and turns a cylinder, which is the class's primitive, from a point on the plate
 * along the force for each frame.
 */
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using Primitive3DSurfaces;

namespace Workspace
{
  public class Forceplate : WithPrimitive3D
  {
    private Rectangle3D m_Plate = new Rectangle3D();
    private Vector3D m_PlateOffset = new Vector3D();

    private Cylinder3D m_ForceVector = new Cylinder3D();
    private Cone3D m_ForceVectorHat = new Cone3D();

    public Forceplate(string RGBColor, ref ModelVisual3D v3d, ref double[] Corners) : base(ref v3d, "ForcePlate", RGBColor, 255)
    {
      // The plate image sits with the subject view's images, in Valnebex\Eclipse under the common application data folder.
      m_Plate.Material = new DiffuseMaterial(new ImageBrush(new System.Windows.Media.Imaging.BitmapImage(new System.Uri(System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), Directories.Valnebex, "Eclipse", "FP.jpg"), System.UriKind.Absolute))));

        v3d.Children.Add(m_Plate);

      // Corners holds twelve values, x, y and z for each of the four corners in turn, and the
      // offset is their mean.
      m_PlateOffset.X = (Corners[0] + Corners[3] + Corners[6] + Corners[9]) / 4;
      m_PlateOffset.Y = (Corners[1] + Corners[4] + Corners[7] + Corners[10]) / 4;
      m_PlateOffset.Z = (Corners[2] + Corners[5] + Corners[8] + Corners[11]) / 4;

      m_Rot.Rotation = new AxisAngleRotation3D();
      m_Scale.ScaleX = 5;
      m_Scale.ScaleZ = 5;
    }

    protected override Primitive3D Get3DPrimitive()
    {
      return m_ForceVector;
    }

    public void NewFrameAvailable(ref double[] FV)
    {
      if (m_Parent.Children.IndexOf(m_ForceVector) < 0)
        m_Parent.Children.Add(m_ForceVector);


      // A zero FV[2] would make the start point divide by zero, so in that case the vector is
      // collapsed to zero length.
      if (FV[2] != 0)
      {
        // The start is (-FV[4]/FV[2], FV[3]/FV[2], 0) and the tip adds FV[0..2]. For FV = (0, 0,
        // 100, 50, -20) the start is (0.2, 0.5, 0) and the tip is (0.2, 0.5, 100), giving ScaleY
        // 50 at their midpoint before the plate offset is added.
        Point3D pos = new Point3D(-FV[4] / FV[2], FV[3] / FV[2], 0);
        Point3D tip = new Point3D(pos.X + FV[0], pos.Y + FV[1], pos.Z + FV[2]);

        pos += m_PlateOffset;
        tip += m_PlateOffset;

        Vector3D diff = new Vector3D();

        diff = tip - pos;


        m_Scale.ScaleY = diff.Length / 2;

        m_Trans.OffsetX = (pos.X + tip.X) / 2;
        m_Trans.OffsetY = (pos.Y + tip.Y) / 2;
        m_Trans.OffsetZ = (pos.Z + tip.Z) / 2;

        diff.Normalize();

        Vector3D axis = new Vector3D(0, 0, 0);
        axis.X = diff.Z;
        axis.Z = -diff.X;
        double angle = (System.Math.Acos(diff.Y) * 180.0) / System.Math.PI;
        m_Rot.CenterX = m_Trans.OffsetX;
        m_Rot.CenterY = m_Trans.OffsetY;
        m_Rot.CenterZ = m_Trans.OffsetZ;

        m_Rot.Rotation.SetValue(AxisAngleRotation3D.AxisProperty, axis);
        m_Rot.Rotation.SetValue(AxisAngleRotation3D.AngleProperty, angle);
      }
      else
        m_Scale.ScaleY = 0;
    }
  }
}
