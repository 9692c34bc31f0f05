Imports System.IO
Imports C3DLibrary

Public Class C3DTests
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ' LHEE over 5 frames at 100 Hz (frame 1 is time 0); three events, one per context.
    Private Function WriteTrial() As String
        Dim f As String = Path.Combine(Dir, "Walk.c3d")
        WriteC3D(f, 100, {("LHEE", New Single(,) {{1, 10, 100}, {2, 20, 200}, {3, 30, 300}, {4, 40, 400}, {5, 50, 500}})},
                 {("Right", "Foot Off", 0.03F), ("Left", "Foot Strike", 0.01F), ("General", "Event", 0.02F)})
        Return f
    End Function

    <Fact>
    Public Sub ReadsHeaderParametersTrajectoryAndEvents()
        Dim c As New C3DFile(WriteTrial())
        Assert.True(c.IsValid, c.ErrorMessage)
        Assert.Equal({100.0F, 1, 5, 1, 3}, {c.VideoRate, c.StartFrame, c.EndFrame, c.TrajectoryCount, c.EventCount})
        Assert.Equal(Of Object)(100.0F, c.GetParameterValue("POINT", "RATE", 0, Nothing))
        Dim t As C3DTrajectory = c.GetTrajectory("LHEE")
        Assert.Equal({1.0F, 2, 3, 4, 5}, t.GetAllValues(EC3DTrajectoryComponent.X).Select(Function(v) v.ToSingle()))
        Assert.Equal(300.0F, t.GetValueAt(0.02F, EC3DTrajectoryComponent.Z).ToSingle())
        Assert.Equal(25.0F, t.GetValueAt(0.015F, EC3DTrajectoryComponent.Y).ToSingle(), 3)
        Assert.Equal(0.0F, t.GetValueAt(0.01F, EC3DTrajectoryComponent.R).ToSingle())
        Assert.False(t.GetValueAt(0.05F, EC3DTrajectoryComponent.X).IsValid())
        Assert.Equal({0.01F}, c.GetEvents(EC3DValnebexEventTypes.LeftFootContact))
        Assert.Equal({0.03F}, c.GetEvents(EC3DValnebexEventTypes.RightFootOff))
        Assert.Equal({0.02F}, c.GetEvents(EC3DValnebexEventTypes.GeneralGeneral))
        Assert.Empty(c.GetEvents(EC3DValnebexEventTypes.RightFootContact))
        Assert.Equal(New Single(,) {{0.01F, 0.03F}}, c.GetEventPairs(EC3DValnebexEventTypes.LeftFootContact, EC3DValnebexEventTypes.RightFootOff))
    End Sub

    <Fact>
    Public Sub SaveAsKeepsValuesAndChanges()
        Dim c As New C3DFile(WriteTrial())
        Assert.True(c.AddEvent(New C3DAddEvent(0.04F, EC3DValnebexEventTypes.RightFootContact)))
        Assert.False(c.AddEvent(New C3DAddEvent(0.01005F, EC3DValnebexEventTypes.LeftFootContact)))
        c.SetParameterValue("POINT", "UNITS", "m")
        Assert.True(c.SaveAs(Path.Combine(Dir, "Copy")), c.ErrorMessage)

        Dim r As New C3DFile(Path.Combine(Dir, "Copy.c3d"))
        Assert.True(r.IsValid, r.ErrorMessage)
        Assert.Equal({100.0F, 1, 5, 4}, {r.VideoRate, r.StartFrame, r.EndFrame, r.EventCount})
        Assert.Equal(Of Object)("m", r.GetParameterValue("POINT", "UNITS", 0, Nothing))
        Assert.Equal({1.0F, 2, 3, 4, 5}, r.GetTrajectory("LHEE").GetAllValues(EC3DTrajectoryComponent.X).Select(Function(v) v.ToSingle()))
        Assert.Equal(500.0F, r.GetTrajectory(0).GetValueAt(0.04F, EC3DTrajectoryComponent.Z).ToSingle())
        Assert.Equal({0.01F}, r.GetEvents(EC3DValnebexEventTypes.LeftFootContact))
        Assert.Equal({0.04F}, r.GetEvents(EC3DValnebexEventTypes.RightFootContact))
        Assert.Equal({0.02F}, r.GetEvents(EC3DValnebexEventTypes.GeneralGeneral))
    End Sub
End Class
