/*
 * Holds a trial event's time and type. Events made from a time and type are marked not permanent,
 * while those read by index from a C3D file are marked permanent.
 */
using System.Windows;
using System.Windows.Media.Media3D;
using System;
using System.Reflection;
using Microsoft.Win32;
using System.Windows.Controls;
using C3DLibrary;

namespace Workspace
{
  public class TrialEvent
  {
    private float m_Time;
    private EC3DValnebexEventTypes m_Type;
    private bool m_bPermanent;

    /// <summary>
    /// These properties are read-only, and nothing changes an event after construction.
    /// </summary>
    public float Time {get { return m_Time; }}
    public EC3DValnebexEventTypes EventType { get { return m_Type; } }
    public bool Permanent { get { return m_bPermanent; } }
    
    public TrialEvent(float time, EC3DValnebexEventTypes type)
    {
      m_Time = time;
      m_Type = type;
      m_bPermanent = false;
    }

    public TrialEvent(int index, ref C3DFile file)
    {
      C3DEvent ev = file.GetEvent(index);
      m_Time = ev.Time;
      m_Type = ev.Type;
      m_bPermanent = true;
    }
  }
}
