Imports System.Xml.Linq

''' <summary> This class encapsulates the data in a .vsk file. </summary>
''' <remarks>
''' Loads the data into memory and exposes it via some simple methods.
''' </remarks>
Public Class VSKFile
    ''' <summary> Loads a .vsk file. </summary>
    ''' <param name="VSKFilePath"> The file path for the vsk file to be loaded </param>
    ''' <remarks> All data is loaded into memory. If loading fails then you will be presented with a message. </remarks>
    Public Sub New(ByVal VSKFilePath As String)
        Dim xmlNs As XNamespace = XNamespace.Get("")
        Dim xElementName_Parameters = xmlNs.GetName("Parameters")
        Dim xElementName_Skeleton = xmlNs.GetName("Skeleton")
        Dim xElementName_Segment = xmlNs.GetName("Segment")
        Dim xElementName_MarkerSet = xmlNs.GetName("MarkerSet")
        Dim xElementName_Markers = xmlNs.GetName("Markers")
        Dim xElementName_Marker = xmlNs.GetName("Marker")
        Dim xElementName_Sticks = xmlNs.GetName("Sticks")
        Dim xElementName_Stick = xmlNs.GetName("Stick")

        ' Lists are created before the Try so the count and lookup methods work after a failed
        ' load, holding whatever was read before the error.
        MyMarkers = New List(Of VSKMarker)
        MySticks = New List(Of VSKStick)
        MyParameters = New List(Of VSKParameter)
        MySegments = New List(Of VSKSegment)

        ' Load order matters: parameters feed segment expressions, segments feed markers, markers
        ' feed sticks.
        Try
            Dim xe = XDocument.Load(VSKFilePath).Root
            ' Any child of a Parameters element whose name contains "Parameter" is taken.
            Dim q = From p In xe.Descendants(xElementName_Parameters).Elements() Where p.Name.ToString.Contains("Parameter") Select p

            For i = 0 To q.Count - 1
                MyParameters.Add(New VSKParameter(q(i)))
            Next

            q = From p In xe.Descendants(xElementName_Skeleton).Elements(xElementName_Segment) Select p
            ' Only the first Segment directly under Skeleton becomes the root; sibling roots are
            ' skipped.
            If q.Count >= 1 Then ReadSkeleton(q(0), Nothing)

            q = From p In xe.Descendants(xElementName_MarkerSet).Elements(xElementName_Markers).Elements(xElementName_Marker) Select p
            For i = 0 To q.Count - 1
                MyMarkers.Add(New VSKMarker(q(i), MySegments))
            Next
            ' GlobalPositionWithZOffset measures every marker from the lowest one.
            If MyMarkers.Count > 0 Then VSKMarker.MarkerWithLowestZCoordinate = MyMarkers.OrderBy(Function(m) m.GlobalPosition.Z).First().GlobalPosition

            q = From p In xe.Descendants(xElementName_MarkerSet).Elements(xElementName_Sticks).Elements(xElementName_Stick) Select p
            For i = 0 To q.Count - 1
                MySticks.Add(New VSKStick(q(i), MyMarkers))
            Next

        Catch ex As System.Exception
            ' Errors are shown in a message box, not rethrown, so the caller gets a partly filled
            ' object.
            MsgBox("Failed to read VSK file: " & VSKFilePath & vbCrLf & vbCrLf & _
                   "Error message: " & ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub

    ''' <summary> Recursively loop through the segments of the skeletal model in the file. </summary>
    ''' <remarks> Joint elements are ignored.  </remarks>
    Private Sub ReadSkeleton(ByRef xe As XElement, ByRef parentSegment As VSKSegment)
        Dim xmlNs As XNamespace = XNamespace.Get("")
        Dim xElementName_Segment = xmlNs.GetName("Segment")

        ' Added before its children, so MySegments lists every parent ahead of its descendants;
        ' the root gets Nothing as parent. Only Segment children are followed.
        Dim CurrentSegment As New VSKSegment(xe, parentSegment, MyParameters)
        MySegments.Add(CurrentSegment)

        Dim segments = From p In xe.Elements(xElementName_Segment) Select p
        For Each segment In segments
            ReadSkeleton(segment, CurrentSegment)
        Next
    End Sub

    Private MyVSKFile As String
    Private MyMarkers As List(Of VSKMarker)
    ''' <summary> Gets the number of markers in the file. </summary>
    Function GetMarkerCount() As Integer
        Return MyMarkers.Count
    End Function
    ''' <summary> Gets the marker for the given index. </summary>
    Function GetMarker(ByVal index As Integer) As VSKMarker
        ' An out-of-range index throws.
        Return MyMarkers(index)
    End Function
    ''' <summary> Gets the marker for the given name. </summary>
    Function GetMarker(ByVal name As String) As VSKMarker
        ' Nothing when no marker has the name; the first match on duplicates.
        Return MyMarkers.Find(Function(item As VSKMarker) item.Name = name)
    End Function

    Private MySticks As List(Of VSKStick)
    ''' <summary> Gets the number of sticks in the file. </summary>
    Function GetStickCount() As Integer
        Return MySticks.Count
    End Function
    ''' <summary> Gets a stick for the given index. </summary>
    Function GetStick(ByVal index As Integer) As VSKStick
        Return MySticks(index)
    End Function

    Private MyParameters As List(Of VSKParameter)

    Private MySegments As List(Of VSKSegment)
End Class
