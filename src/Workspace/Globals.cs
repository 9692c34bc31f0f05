/*
 * Holds shared path, filter and key strings, and the Subject class, which builds a subject's
 * markers and sticks from its model file and updates them frame by frame. The constructor finds
 * the model file, asking the user when it is not beside the trial, then creates the markers and
 * the sticks that join them. NewFrameAvailable matches frame labels to markers, moves the markers,
 * averages the visible positions and redraws the sticks.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media.Media3D;
using System.Xml.Linq;
using System.IO;
using System;
using Microsoft.Win32;
using System.Windows.Controls;
using C3DLibrary;
using System.Linq;
using VSKLibrary;

namespace Workspace
{
  public struct Directories
  {
    public static string Valnebex = "Valnebex";
    public static string Nexus = "Nexus";
    public static string Models = "ModelTemplates";
  }

  public struct Filters
  {
    public static string Models = "Valnebex Model Files|*.vsk;*.vst";
  }

  public struct Extensions
  {
    public static string VSK = ".VSK";
  }

  public struct RegKeys
  {
    public static string PROECLIPSE = "HKEY_CURRENT_USER\\Software\\dornevo\\ProEclipse";
    public static string CurrentFolder = "CurrentFolder";
  }

  public class Subject
  {
    private ModelVisual3D m_rParentModelVisual;
    public List<Marker> m_MarkerList = new List<Marker>();
    public List<Stick> m_StickList = new List<Stick>();
    /// <summary>
    /// Mean position of the markers visible in the latest frame; it stays at zero when none is
    /// visible.
    /// </summary>
    public double[] m_AvgPos = new double[3];
    public Subject(string SubjectName, string FilePath, ref ModelVisual3D v3d, bool bShowVSKMarkers)
    {
      m_AvgPos[0] = 0;
      m_AvgPos[1] = 0;
      m_AvgPos[2] = 0;

      m_rParentModelVisual = v3d;

      // The model file is expected beside the trial, named after the subject with a .VSK
      // extension added (a subject name may hold a dot).
      string vskpath = Path.Combine(Path.GetDirectoryName(FilePath), SubjectName);
      vskpath = vskpath + Extensions.VSK;

      // If the dialog is cancelled, vskpath still names the file that was not found.
      if (!File.Exists(vskpath))
      {
        string vicondir = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles);
        vicondir = Path.Combine(vicondir, Directories.Valnebex);
        vicondir = Path.Combine(vicondir, Directories.Nexus);
        string modeldir = Path.Combine(vicondir, Directories.Models);

        OpenFileDialog fdlg = new OpenFileDialog();
        fdlg.InitialDirectory = modeldir;
        fdlg.Filter = Filters.Models;
        
        bool? result = fdlg.ShowDialog();

        if (result.HasValue && result == true)
          vskpath = fdlg.FileName;
      }

      // Any exception while reading the model is swallowed, leaving the subject with whatever
      // markers and sticks were added before it.
      try
      {
        VSKFile vskfile = new VSKFile(vskpath);

        for (int i = 0; i < vskfile.GetMarkerCount(); ++i)
        {
          VSKMarker vm = vskfile.GetMarker(i);

          if (vm.Status == VSKMarker.MarkerStatus.MODELLED)
            continue;

          // Each Marker built with a radius also stores it as the last-used radius, so the sticks
          // made below are half the radius of the last marker read.
          m_MarkerList.Add(new Marker(vm.Name, vm.ColourString, vm.Radius, ref v3d));
          if (bShowVSKMarkers)
          {
            System.Windows.Media.Media3D.Point3D pos = vm.GlobalPositionWithZOffset;
            m_MarkerList.Last().NewFrameAvailable(pos.X, pos.Y, pos.Z, false);
          }
        }

        for (int i = 0; i < vskfile.GetStickCount(); ++i)
        {
          VSKStick vk = vskfile.GetStick(i);

          // Markers are matched by ToString() against the stick's marker names, and the first
          // match wins; a stick that names a skipped or absent marker is not created.
          Marker rM1 = m_MarkerList.Find(delegate(Marker m) { return m.ToString() == vk.Marker1; });
          Marker rM2 = m_MarkerList.Find(delegate(Marker m) { return m.ToString() == vk.Marker2; });

          if (rM1 != null && rM2 != null)
          {
            m_StickList.Add(new Stick(ref rM1, ref rM2, vk.ColourString, ref v3d));
            if (bShowVSKMarkers)
              m_StickList.Last().NewFrameAvailable();
          }
        }
      }
      catch
      {
      }
    }

    /// <summary>
    /// Only markers are searched; the first one whose HitTest accepts geo is returned, or null if
    /// none does.
    /// </summary>
    public Base3D GetPrimitiveFromGeo(ref GeometryModel3D geo)
    {
      foreach (Marker m in m_MarkerList)
      {
        if (m.HitTest(ref geo))
          return m;
      }

      return null;
    }

    public bool AllMarkersPresent(ref string[] labels, ref double[] x, ref double[] y, ref double[] z, ref bool[] o)
    {
      for (int i = 0; i < labels.Length; ++i)
      {
        // A label such as "a:b" is reduced to its second colon-separated part, "b"; a label with
        // no colon is used whole.
        string[] splitString = labels[i].Split(':');
        string label = splitString.Length > 1 ? splitString[1] : splitString[0];

        Marker marker = m_MarkerList.Find(delegate(Marker m) { return m.ToString() == label; });

        // Returns false at the first label that names a subject marker and is flagged in o; labels
        // that name no marker are ignored, and an empty label array gives true.
        if(marker!=null && o[i])
            return false;
      }

      return true;
    }

    public bool NewFrameAvailable(ref string[] labels, ref C3DType[] points)
    {
      m_AvgPos[0] = 0;
      m_AvgPos[1] = 0;
      m_AvgPos[2] = 0;
      int numPos = 0;

      int numMarkers = m_MarkerList.Count;

      for (int i = 0; i < labels.Length; ++i)
      {
        string[] splitString = labels[i].Split(':');
        string label = splitString.Length > 1 ? splitString[1] : splitString[0];

        Marker marker = m_MarkerList.Find(delegate(Marker m) { return m.ToString() == label; });

        if (marker != null)
        {
          // A point that fails IsValid is passed as occluded, which hides the marker and keeps its
          // last position.
          marker.NewFrameAvailable(points[i].X, points[i].Y, points[i].Z, !points[i].IsValid());

          if (!marker.m_bOccluded && marker.m_LastPosition != null)
          {
            m_AvgPos[0] += marker.m_LastPosition[0];
            m_AvgPos[1] += marker.m_LastPosition[1];
            m_AvgPos[2] += marker.m_LastPosition[2];
            ++numPos;
          }
        }
      }

      if (numPos > 0)
      {
        m_AvgPos[0] /= numPos;
        m_AvgPos[1] /= numPos;
        m_AvgPos[2] /= numPos;
      }

      // Sticks are redrawn only after every marker has taken this frame's position, so each stick
      // joins current positions.
      foreach (Stick s in m_StickList)
        s.NewFrameAvailable();

      return true;
    }
  }
}
