/*
 * Draws a cylinder joining two markers, named after them with a dash between, half as thick as the
 * last marker radius used. Each frame it spans from the first marker to the second, or hides if
 * either marker is occluded.
 */
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using System.Windows;

namespace Workspace
{
  public class Stick : Cylinder
  {
    private Marker m_rMarker1;
    private Marker m_rMarker2;

    public Stick(ref Marker m1, ref Marker m2, string RGBColor, ref ModelVisual3D v3d) : base(m1.ToString() + "-" + m2.ToString(), RGBColor, ref v3d, Base3D.s_LastUsedRadius / 2)
    {
      m_rMarker1 = m1;
      m_rMarker2 = m2;
    }

    public void NewFrameAvailable()
    {
      if (m_rMarker1.m_LastPosition != null && m_rMarker2.m_LastPosition != null && !m_rMarker1.m_bOccluded && !m_rMarker2.m_bOccluded)
      {
        // dir runs from marker 1 to marker 2, so the cylinder spans exactly between them.
        Vector3D dir = new Vector3D(m_rMarker2.m_LastPosition[0] - m_rMarker1.m_LastPosition[0], m_rMarker2.m_LastPosition[1] - m_rMarker1.m_LastPosition[1], m_rMarker2.m_LastPosition[2] - m_rMarker1.m_LastPosition[2]);
        Point3D pos = new Point3D(m_rMarker1.m_LastPosition[0], m_rMarker1.m_LastPosition[1], m_rMarker1.m_LastPosition[2]);
        SetPosition(pos, dir);
      }
      else
        Hide();
    }
  }
}
