Imports System.IO
Imports C3DLibrary

''' <summary>
''' Each test writes a small trial with WriteC3D into Dir and opens it with C3DFile; the save tests
''' then read the SaveAs copy again, so those values are checked after a full round trip.
''' </summary>
Public Class C3DTests
    ''' <summary>
    ''' xUnit makes one instance per test, so each test gets its own random folder and the fixed
    ''' names Walk.c3d and Copy.c3d do not clash.
    ''' </summary>
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ' LHEE over 5 frames at 100 Hz (frame 1 is time 0); three events, one per context.
    Private Function WriteTrial(Optional pointDescription As String = "") As String
        Dim f As String = Path.Combine(Dir, "Walk.c3d")
        ' The events are listed out of time order; the reads below expect them as RightFootOff,
        ' LeftFootContact (context Left, label Foot Strike) and GeneralGeneral.
        WriteC3D(f, 100, {("LHEE", New Single(,) {{1, 10, 100}, {2, 20, 200}, {3, 30, 300}, {4, 40, 400}, {5, 50, 500}})},
                 {("Right", "Foot Off", 0.03F), ("Left", "Foot Strike", 0.01F), ("General", "Event", 0.02F)}, pointDescription:=pointDescription)
        Return f
    End Function

    <Fact>
    Public Sub ReadsHeaderParametersTrajectoryAndEvents()
        Dim c As New C3DFile(WriteTrial())
        Assert.True(c.IsValid, c.ErrorMessage)
        ' EndFrame 5 follows from five rows written with first frame 1; the literal is inferred as
        ' Single, so the integers compare as floats.
        Assert.Equal({100.0F, 1, 5, 1, 3}, {c.VideoRate, c.StartFrame, c.EndFrame, c.TrajectoryCount, c.EventCount})
        Assert.Equal(Of Object)(100.0F, c.GetParameterValue("POINT", "RATE", 0, Nothing))
        Dim t As C3DTrajectory = c.GetTrajectory("LHEE")
        Assert.Equal({1.0F, 2, 3, 4, 5}, t.GetAllValues(EC3DTrajectoryComponent.X).Select(Function(v) v.ToSingle()))
        ' Time is (frame - 1) / 100, so 0.02 s is frame 3, whose Z is 300.
        Assert.Equal(300.0F, t.GetValueAt(0.02F, EC3DTrajectoryComponent.Z).ToSingle())
        ' 0.015 s lies halfway between frame 2 (Y 20) and frame 3 (Y 30); the expected 25 is their
        ' mean, compared to three decimals.
        Assert.Equal(25.0F, t.GetValueAt(0.015F, EC3DTrajectoryComponent.Y).ToSingle(), 3)
        ' R is the residual, which the writer sets to 0 for every sample.
        Assert.Equal(0.0F, t.GetValueAt(0.01F, EC3DTrajectoryComponent.R).ToSingle())
        ' 0.05 s would be frame 6, one past the last frame at 0.04 s.
        Assert.False(t.GetValueAt(0.05F, EC3DTrajectoryComponent.X).IsValid())
        Assert.Equal({0.01F}, c.GetEvents(EC3DValnebexEventTypes.LeftFootContact))
        Assert.Equal({0.03F}, c.GetEvents(EC3DValnebexEventTypes.RightFootOff))
        Assert.Equal({0.02F}, c.GetEvents(EC3DValnebexEventTypes.GeneralGeneral))
        Assert.Empty(c.GetEvents(EC3DValnebexEventTypes.RightFootContact))
        ' One row per pair: the left contact at 0.01 s with the right foot off at 0.03 s.
        Assert.Equal(New Single(,) {{0.01F, 0.03F}}, c.GetEventPairs(EC3DValnebexEventTypes.LeftFootContact, EC3DValnebexEventTypes.RightFootOff))
        ' Half a frame before the first frame is outside the trial; a single sample is taken at the start.
        Assert.False(t.GetValueAt(-0.005F, EC3DTrajectoryComponent.X).IsValid())
        ' The start, 0.01 s, is frame 2, whose Y is 20.
        Assert.Equal(20.0F, t.GetTimeNormalizedValuesBetween(0.01F, 0.03F, 1, EC3DTrajectoryComponent.Y).Single().ToSingle())
        Assert.True(New C3DString("").FromString("mm"))
    End Sub

    <Fact>
    Public Sub ReadsAnalogChannelWithTwoSamplesPerFrame()
        Dim f As String = Path.Combine(Dir, "Emg.c3d")
        ' New Single(4, 2) is five frames of zero X, Y and Z, matching the five EMG rows; the two
        ' columns give two samples a frame.
        WriteC3D(f, 100, {("LHEE", New Single(4, 2) {})}, {("General", "Event", 0.02F)},
                 {("EMG", New Single(,) {{1, 2}, {3, 4}, {5, 6}, {7, 8}, {9, 10}})})
        Dim a As C3DAnalogChannel = New C3DFile(f).GetAnalogChannel("EMG")
        ' Length counts samples, not frames: 5 frames times 2.
        Assert.Equal(10, a.Length)
        Assert.Equal(5.0F, a.GetDataAt(3).ToSingle())
    End Sub

    <Fact>
    Public Sub SaveAsKeepsValuesAndChanges()
        Dim c As New C3DFile(WriteTrial())
        Assert.True(c.AddEvent(New C3DAddEvent(0.04F, EC3DValnebexEventTypes.RightFootContact)))
        ' A left contact 0.05 ms after the existing one at 0.01 s is expected to be refused, so
        ' the copy holds 3 + 1 = 4 events.
        Assert.False(c.AddEvent(New C3DAddEvent(0.01005F, EC3DValnebexEventTypes.LeftFootContact)))
        c.SetParameterValue("POINT", "UNITS", "m")
        ' SaveAs gets a name without extension; the copy is read back as Copy.c3d.
        Assert.True(c.SaveAs(Path.Combine(Dir, "Copy")), c.ErrorMessage)

        Dim r As New C3DFile(Path.Combine(Dir, "Copy.c3d"))
        Assert.True(r.IsValid, r.ErrorMessage)
        Assert.Equal({100.0F, 1, 5, 4}, {r.VideoRate, r.StartFrame, r.EndFrame, r.EventCount})
        Assert.Equal(Of Object)("m", r.GetParameterValue("POINT", "UNITS", 0, Nothing))
        Assert.Equal({1.0F, 2, 3, 4, 5}, r.GetTrajectory("LHEE").GetAllValues(EC3DTrajectoryComponent.X).Select(Function(v) v.ToSingle()))
        ' Index 0 is LHEE, the only marker; 0.04 s is frame 5, whose Z is 500.
        Assert.Equal(500.0F, r.GetTrajectory(0).GetValueAt(0.04F, EC3DTrajectoryComponent.Z).ToSingle())
        Assert.Equal({0.01F}, r.GetEvents(EC3DValnebexEventTypes.LeftFootContact))
        Assert.Equal({0.04F}, r.GetEvents(EC3DValnebexEventTypes.RightFootContact))
        Assert.Equal({0.02F}, r.GetEvents(EC3DValnebexEventTypes.GeneralGeneral))
    End Sub

    <Fact>
    Public Sub SaveAsKeepsSignedBytesAndNonAsciiText()
        ' The description and the new units contain µ, a non-ASCII character; the writer stores
        ' the description as UTF-8.
        Dim c As New C3DFile(WriteTrial("Marker in µm"))
        c.SetParameterValue("POINT", "UNITS", "µm")
        ' SByte values check that saving keeps the signed one-byte type, so -2 and -1 read back
        ' negative.
        c.SetParameterValue("POINT", "OFFSET", CSByte(-2))
        c.AddParameterValue("POINT", "FLAGS", CSByte(-1))
        ' Two adds give FLAGS two entries, which are read back at indices 0 and 1.
        c.AddParameterValue("POINT", "FLAGS", CSByte(3))
        Assert.True(c.SaveAs(Path.Combine(Dir, "Copy")), c.ErrorMessage)

        Dim r As New C3DFile(Path.Combine(Dir, "Copy.c3d"))
        Assert.True(r.IsValid, r.ErrorMessage)
        Assert.Equal(Of Object)("µm", r.GetParameterValue("POINT", "UNITS", 0, Nothing))
        Assert.Equal(Of Object)({CSByte(-2), CSByte(-1), CSByte(3)},
                                {r.GetParameterValue("POINT", "OFFSET", 0, Nothing), r.GetParameterValue("POINT", "FLAGS", 0, Nothing), r.GetParameterValue("POINT", "FLAGS", 1, Nothing)})
        Assert.Equal({1.0F, 2, 3, 4, 5}, r.GetTrajectory("LHEE").GetAllValues(EC3DTrajectoryComponent.X).Select(Function(v) v.ToSingle()))
    End Sub

    <Fact>
    Public Sub SaveAsPlacesDataAfterParameterSection()
        ' The trial has no ANALOG group, so saving adds ANALOG:USED. With these text lengths the
        ' parameter section ends just short of a block boundary: its 4-byte header (160) or the
        ' added group (175) carries it into the next block.
        For Each pad As Integer In {160, 175}
            Dim c As New C3DFile(WriteTrial())
            c.SetParameterValue("POINT", "NOTE", New String("x"c, pad))
            c.SetParameterValue("POINT", "TEXT", New String("y"c, 200))
            Assert.True(c.SaveAs(Path.Combine(Dir, "Copy")), c.ErrorMessage)
            Dim r As New C3DFile(Path.Combine(Dir, "Copy.c3d"))
            Assert.True(r.IsValid, r.ErrorMessage)
            ' The markers read right only if DATA_START points past the whole parameter section,
            ' including the added group.
            Assert.Equal({1.0F, 2, 3, 4, 5}, r.GetTrajectory("LHEE").GetAllValues(EC3DTrajectoryComponent.X).Select(Function(v) v.ToSingle()))
        Next
    End Sub

    <Fact>
    Public Sub SaveAsKeepsIntegerTrialReadable()
        Dim f As String = Path.Combine(Dir, "Int.c3d")
        ' A positive scale stores value / scale as integers: Y 10 and 20 are stored as 20 and 40
        ' and must read back multiplied by 0.5.
        WriteC3D(f, 100, {("LHEE", New Single(,) {{1, 10, 100}, {2, 20, 200}})}, {("General", "Event", 0.0F)}, scale:=0.5F)
        Dim c As New C3DFile(f)
        Assert.Equal({10.0F, 20}, c.GetTrajectory("LHEE").GetAllValues(EC3DTrajectoryComponent.Y).Select(Function(v) v.ToSingle()))
        Assert.True(c.SaveAs(Path.Combine(Dir, "IntCopy")), c.ErrorMessage)
        Dim r As New C3DFile(Path.Combine(Dir, "IntCopy.c3d"))
        Assert.True(r.IsValid, r.ErrorMessage)
        Assert.Equal({10.0F, 20}, r.GetTrajectory("LHEE").GetAllValues(EC3DTrajectoryComponent.Y).Select(Function(v) v.ToSingle()))
    End Sub
End Class
