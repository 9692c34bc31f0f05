Imports System.IO
Imports System.Text

''' <summary>
''' Test helper: writes a small floating-point .c3d file (header, POINT, EVENT and EVENT_CONTEXT
''' parameters, marker data with residual 0) in the layout C3DFile reads. Frame 1 is time 0.
''' A positive scale writes the markers as 16-bit integers (value / scale) instead. Optionally
''' analog channels as floats (ANALOG group; Samples(frame, sample), the same count of samples a
''' frame for all) and a description for the POINT group, POINT:RATE and POINT:UNITS. The file
''' ends on a whole block, as C3D files do.
''' </summary>
Public Module C3DWriter

    ''' <summary>
    ''' Every marker must have as many rows as the first, and every channel the same rows and
    ''' samples a frame; counts, names and string lengths are written as single bytes, so each must
    ''' stay below 256.
    ''' </summary>
    Public Sub WriteC3D(path As String, rate As Single, markers As (Name As String, XYZ As Single(,))(),
                        events As (Context As String, Label As String, Time As Single)(),
                        Optional analog As (Name As String, Samples As Single(,))() = Nothing, Optional pointDescription As String = "", Optional scale As Single = -1)
        ' Nothing becomes an empty array, so the lengths below need no checks.
        If analog Is Nothing Then analog = {}
        ' Samples a frame come from the first channel; with no channels ratio is 0, so the
        ' header's analog counts are 0 and no analog data is written.
        Dim ratio As Integer = If(analog.Length = 0, 0, analog(0).Samples.GetLength(1))
        Dim frames As Integer = If(markers.Length = 0, 0, markers(0).XYZ.GetLength(0))
        ' Column 0 stays 0 and column 1 holds the time in seconds; with no events this is a
        ' zero-row array.
        Dim times(events.Length - 1, 1) As Single
        For i As Integer = 0 To events.Length - 1
            times(i, 1) = events(i).Time
        Next
        ' Builds the parameter section for a given DATA_START; it is called with 0 to measure the
        ' section and again with the real block, and both calls give the same length because
        ' DATA_START is always a Short.
        Dim params = Function(dataStart As Short)
                         Dim ms As New MemoryStream, w As New BinaryWriter(ms)
                         Group(w, 1, "POINT", pointDescription) : Group(w, 2, "EVENT") : Group(w, 3, "EVENT_CONTEXT")
                         Param(w, 1, "USED", CShort(markers.Length))
                         Param(w, 1, "LABELS", markers.Select(Function(m) m.Name).ToArray())
                         Param(w, 1, "SCALE", scale)
                         Param(w, 1, "RATE", rate, pointDescription)
                         Param(w, 1, "DATA_START", dataStart)
                         Param(w, 1, "FRAMES", CShort(frames))
                         Param(w, 1, "UNITS", "mm", pointDescription)
                         Param(w, 2, "USED", CShort(events.Length))
                         Param(w, 2, "CONTEXTS", events.Select(Function(e) e.Context).ToArray())
                         ' The label's index in the library's event type names; a label that is
                         ' not found gives -1, which becomes 0.
                         Param(w, 2, "ICON_IDS", events.Select(Function(e) CShort(Math.Max(0, Array.IndexOf(C3DLibrary.C3DValnebexEventTypeNames, e.Label)))).ToArray())
                         Param(w, 2, "LABELS", events.Select(Function(e) e.Label).ToArray())
                         Param(w, 2, "DESCRIPTIONS", events.Select(Function(e) "").ToArray())
                         Param(w, 2, "SUBJECTS", events.Select(Function(e) "").ToArray())
                         Param(w, 2, "TIMES", times)
                         Param(w, 2, "GENERIC_FLAGS", events.Select(Function(e) 0S).ToArray())
                         Param(w, 3, "USED", 3S)
                         Param(w, 3, "LABELS", New String() {"Left", "Right", "General"})
                         ' Every statement after Then on this single-line If runs only when there
                         ' are channels.
                         If analog.Length > 0 Then Group(w, 4, "ANALOG") : Param(w, 4, "USED", CShort(analog.Length)) : Param(w, 4, "LABELS", analog.Select(Function(a) a.Name).ToArray())
                         Return ms.ToArray()
                     End Function
        ' The parameter section starts at block 2 and leaves room for the zero byte that ends it.
        Dim ds As Short = CShort(2 + (params(0).Length + 517) \ 512)
        Using f As New BinaryWriter(File.Create(path))
            ' Header: parameter section at block 2, key 80, marker count, analog values a frame,
            ' first frame 1.
            f.Write(New Byte() {2, 80}) : f.Write(CShort(markers.Length)) : f.Write(CShort(analog.Length * ratio)) : f.Write(1S)
            ' Last frame, interpolation gap 0, scale, data start block, analog samples a frame,
            ' frame rate.
            f.Write(CShort(frames)) : f.Write(0S) : f.Write(scale) : f.Write(ds) : f.Write(CShort(ratio)) : f.Write(rate)
            f.Seek(512, SeekOrigin.Begin)
            ' The parameter section header holds its block count ds - 2 and processor type 84,
            ' little-endian like BinaryWriter.
            f.Write(New Byte() {1, 80, CByte(ds - 2), 84}) : f.Write(params(ds))
            ' Blocks count from 1, so block ds starts at byte 512 * (ds - 1).
            f.Seek(512 * (ds - 1), SeekOrigin.Begin)
            For fr As Integer = 0 To frames - 1
                For Each m In markers
                    For k As Integer = 0 To 2
                        ' Integer mode divides by the scale: 10 with scale 0.5 is stored as 20.
                        If scale < 0 Then f.Write(m.XYZ(fr, k)) Else f.Write(CShort(m.XYZ(fr, k) / scale))
                    Next
                    If scale < 0 Then f.Write(0.0F) Else f.Write(0S)
                Next
                ' Each frame's analog part follows its markers, sample by sample, and each sample
                ' holds one value of every channel in order.
                For s As Integer = 0 To ratio - 1
                    For Each a In analog : f.Write(a.Samples(fr, s)) : Next
                Next
            Next
            ' Rounds the length up to a multiple of 512: 1600 bytes become 2048.
            f.BaseStream.SetLength(((f.BaseStream.Length + 511) \ 512) * 512)
        End Using
    End Sub

    Private Sub Group(w As BinaryWriter, id As Byte, name As String, Optional description As String = "")
        Dim t As Byte() = Encoding.UTF8.GetBytes(description)
        ' A group carries a negative ID, written as the byte 256 - id (255 for 1); its parameters
        ' use the positive id.
        w.Write(CByte(name.Length)) : w.Write(CByte(256 - id)) : w.Write(Encoding.ASCII.GetBytes(name))
        ' The offset to the next record counts its own 2 bytes, the length byte and the
        ' description.
        w.Write(CUShort(3 + t.Length)) : w.Write(CByte(t.Length)) : w.Write(t)
    End Sub

    ' v is a String, String(), Short, Short(), Single or Single(,) (rows of 2-D floats).
    Private Sub Param(w As BinaryWriter, id As Byte, name As String, v As Object, Optional description As String = "")
        Dim b As New MemoryStream, d As New BinaryWriter(b)
        ' A lone string is handled as a one-element array, but it gets one dimension below instead
        ' of two.
        Dim s As String() = If(TypeOf v Is String, {CStr(v)}, TryCast(v, String()))
        If s IsNot Nothing Then
            Dim n As Integer = 1
            ' n is the longest entry, at least 1, and every entry is padded to it, so Left, Right
            ' and General give three 7-byte entries.
            For Each x In s : n = Math.Max(n, x.Length) : Next
            d.Write(CByte(255)) : d.Write(CByte(If(TypeOf v Is String, 1, 2))) : d.Write(CByte(n))
            If TypeOf v IsNot String Then d.Write(CByte(s.Length))
            For Each x In s : d.Write(Encoding.ASCII.GetBytes(x.PadRight(n))) : Next
        ElseIf TypeOf v Is Single(,) Then
            Dim a As Single(,) = v
            ' Dimensions are written as columns, then rows; For Each walks row by row, so TIMES
            ' for three events has dimensions 2 by 3, with each event's pair kept together.
            d.Write(CByte(4)) : d.Write(CByte(2)) : d.Write(CByte(a.GetLength(1))) : d.Write(CByte(a.GetLength(0)))
            For Each x As Single In a : d.Write(x) : Next
        Else
            ' A scalar is wrapped so that one loop writes it; its 0 dimensions mark it as a single
            ' value.
            Dim a As Array = If(TypeOf v Is Array, v, New Object() {v})
            Dim isShort As Boolean = TypeOf v Is Short OrElse TypeOf v Is Short()
            d.Write(CByte(If(isShort, 2, 4))) : d.Write(CByte(If(TypeOf v Is Array, 1, 0)))
            If TypeOf v Is Array Then d.Write(CByte(a.Length))
            For Each x In a
                ' Any value that is not a Short is written as a 4-byte float, as for SCALE and
                ' RATE.
                If isShort Then d.Write(CShort(x)) Else d.Write(CSng(x))
            Next
        End If
        Dim t As Byte() = Encoding.UTF8.GetBytes(description)
        d.Write(CByte(t.Length)) : d.Write(t)
        w.Write(CByte(name.Length)) : w.Write(id) : w.Write(Encoding.ASCII.GetBytes(name))
        ' The offset covers its own 2 bytes plus the type, dimensions, data and description held
        ' in b.
        w.Write(CUShort(b.Length + 2)) : w.Write(b.ToArray())
    End Sub

End Module
