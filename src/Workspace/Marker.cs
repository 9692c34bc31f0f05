/*
 * Draws a sphere marker that remembers its last visible position and whether it is occluded, and
 * is placed from frame data or from XML. Sticks and Subject read m_LastPosition and m_bOccluded to
 * place sticks and to average positions.
 */
using System.Xml.Linq;
using System.Windows.Media.Media3D;
using Primitive3DSurfaces;

namespace Workspace
{
  public class Marker : WithPrimitive3D
  {
    protected override Primitive3D Get3DPrimitive()
    {
      return m_Sphere;
    }

    private Sphere3D m_Sphere = new Sphere3D();
    public double[] m_LastPosition = new double[3];
    public bool m_bOccluded = true;

    /// <summary>
    /// Without a radius, the sphere uses the radius of the last marker that was built with one.
    /// </summary>
    public Marker(string Name, string RGBColor, ref ModelVisual3D v3d) : base(ref v3d, Name, RGBColor, 255)
    {
      m_Scale.ScaleX = s_LastUsedRadius;
      m_Scale.ScaleY = s_LastUsedRadius;
      m_Scale.ScaleZ = s_LastUsedRadius;
    }
    public Marker(string Name, string RGBColor, double radius, ref ModelVisual3D v3d) : base(ref v3d, Name, RGBColor, 255)
    {
      m_Scale.ScaleX = radius;
      m_Scale.ScaleY = radius;
      m_Scale.ScaleZ = radius;
      s_LastUsedRadius = radius;
    }

    public double DistanceTo(ref Marker Other)
    {
      // If either marker is occluded the result is Double.MaxValue; otherwise it is the
      // straight-line distance, for example 5 between (0,0,0) and (3,4,0).
      if (m_bOccluded || Other.m_bOccluded || m_LastPosition == null || Other.m_LastPosition == null)
        return System.Double.MaxValue;

      return System.Math.Sqrt((m_LastPosition[0] - Other.m_LastPosition[0]) * (m_LastPosition[0] - Other.m_LastPosition[0]) +
                              (m_LastPosition[1] - Other.m_LastPosition[1]) * (m_LastPosition[1] - Other.m_LastPosition[1]) +
                              (m_LastPosition[2] - Other.m_LastPosition[2]) * (m_LastPosition[2] - Other.m_LastPosition[2]));
    }
    public void SetPosition(double x, double y, double z, bool occluded)
    {
      m_bOccluded = occluded;

      // An occluded marker is hidden, and its last position is left as it was.
      if (m_bOccluded)
      {
        Hide();
        return;
      }

      m_LastPosition[0] = x;
      m_LastPosition[1] = y;
      m_LastPosition[2] = z;

      m_Trans.OffsetX = m_LastPosition[0];
      m_Trans.OffsetY = m_LastPosition[1];
      m_Trans.OffsetZ = m_LastPosition[2];

      Show();
    }

    public override void UpdateVisual(XElement xe)
    {
      // If the X, Y or Z attribute is missing the marker is hidden; when all three are present the
      // marker is marked visible and moved.
      if (xe.Attribute("X") != null && xe.Attribute("Y") != null && xe.Attribute("Z") != null)
        SetPosition(ParseDouble(xe.Attribute("X").Value), ParseDouble(xe.Attribute("Y").Value), ParseDouble(xe.Attribute("Z").Value), false);
      else
        Hide();
    }

    public void NewFrameAvailable(double x, double y, double z, bool occluded)
    {
      SetPosition(x, y, z, occluded);
    }
  }
}
