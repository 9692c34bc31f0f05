' Holds one marker trajectory (one POINT label) as four per-frame arrays, R then X, Y and Z, that
' are read lazily from the file's raw frame data the first time any value is asked for. Every
' query method calls ReadData first, and that call succeeds only after DataStartIndex has been
' given a non-negative byte offset. The R array doubles as a validity flag: a negative R marks a
' frame as occluded, and FirstValidFrame, ExpandBoundingBox and CreateTrajectoryComponent all test
' it. Names, the subject prefix and the unit come from the file's parameters and are parsed on
' demand by GetNameAndPrefix.
Imports C3DLibrary.C3DConstants

<DebuggerDisplay("Name = {MyName}")> _
Public Class C3DTrajectory
    Inherits C3DBase

    ''' <summary>
    ''' Always four arrays in the order R, X, Y, Z, so list index 0 is R and indexes 1 to 3 are the
    ''' coordinates.
    ''' </summary>
    Private MyRXYZ As New List(Of Single())
    Private MySubjectPrefix As String = ""
    Private MyPrefixedName As String = ""
    ''' <summary>
    ''' Byte offset of this trajectory's first frame in the file's raw data; -1 means not set, and
    ''' ReadData refuses to read.
    ''' </summary>
    Private MyDataStartIndex As Integer = -1

    Public Sub New(ByVal index As Integer, ByRef file As C3DFile)
        MyBase.New(file, index, True)

        ' Adds four empty placeholders so MyRXYZ(0..3) exist before ReadData resizes them.
        For i As Integer = 0 To 3
            MyRXYZ.Add(New Single() {})
        Next
    End Sub


    Public Sub New(ByVal name As String, ByVal unit As String, ByVal index As Integer, ByRef file As C3DFile, ByRef X As Single(), ByRef Y As Single(), ByRef Z As Single(), ByRef R As Single())
        MyBase.New(file, index, False)
        MyName = name
        ' R goes first to keep the R, X, Y, Z slot order that the rest of the class indexes by.
        MyRXYZ.Add(R) : MyRXYZ.Add(X) : MyRXYZ.Add(Y) : MyRXYZ.Add(Z)
        ' Records the label and an empty description in the POINT parameters at this index.
        MyFile.SetParameterValue(GroupName, NameParamName, name, index)
        MyFile.SetParameterValue(GroupName, "DESCRIPTIONS", "", index)
        ' The label is added to a unit's type group only when the file knows that unit; an unknown
        ' unit is skipped silently.
        Dim typeGroup As C3DTypeGroup = MyFile.GetTypeGroupFromUnit(unit)
        If Not typeGroup Is Nothing Then
            typeGroup.AddLabel(name)
        End If
    End Sub


    Public ReadOnly Property Length() As Integer
        Get
            Return MyFile.EndFrame - MyFile.StartFrame + 1
        End Get
    End Property

    Public WriteOnly Property DataStartIndex() As Integer
        Set(ByVal value As Integer)
            MyDataStartIndex = value
        End Set
    End Property

    Public Function ReadData() As Boolean
        If MyDataStillNeedsToBeRead = False Then
            Return True
        End If
        ' Data can't be located until the owner sets DataStartIndex.
        If MyDataStartIndex < 0 Then
            Return False
        End If

        Dim dataStartIndex As Integer = MyDataStartIndex
        Dim scale As Single
        Dim length As Integer = MyFile.EndFrame - MyFile.StartFrame + 1
        For i As Integer = 0 To 3
            ' Sizes each array to one entry per frame; for example frames 10 to 19 give 10
            ' entries.
            ReDim Preserve MyRXYZ(i)(length - 1)
        Next

        ' Only the magnitude of the scale is used, so a negative scale factor scales integer data
        ' the same as a positive one.
        If MyFile.VideoScale < 0 Then
            scale = -MyFile.VideoScale
        Else
            scale = MyFile.VideoScale
        End If

        Dim dataLength As Integer = MyFile.MyC3DData.Length
        Dim useFloatingPoint As Boolean = MyFile.UsesFloatingPoint
        For frame As Integer = 0 To MyFile.EndFrame - MyFile.StartFrame
            ' X, Y and Z are the first three fields of a frame: 4-byte singles at offsets 0, 4 and
            ' 8, or 2-byte integers at 0, 2 and 4 that are multiplied by the scale.
            For index As Integer = 0 To 2
                If useFloatingPoint = True Then
                    MyRXYZ(index + 1)(frame) = C3DFile.ToSingle(MyFile.MyC3DData, dataStartIndex + index * 4)
                Else
                    MyRXYZ(index + 1)(frame) = System.BitConverter.ToInt16(MyFile.MyC3DData, dataStartIndex + (index * 2)) * scale
                End If
            Next
            If useFloatingPoint = True Then
                MyRXYZ(0)(frame) = C3DFile.ToSingle(MyFile.MyC3DData, dataStartIndex + 12)
                ' Values at or above 32768 have 65536 subtracted, which puts them in the negative
                ' range that the class treats as occluded.
                If MyRXYZ(0)(frame) >= 32768 Then
                    MyRXYZ(0)(frame) -= 65536
                End If
            Else
                MyRXYZ(0)(frame) = System.BitConverter.ToInt16(MyFile.MyC3DData, dataStartIndex + 6)
            End If
            ' For positive R only the low 8 bits are kept and then scaled; for example 261 And 255
            ' gives 5, so the result is 5 times the scale. Zero and negative values are left as
            ' they are.
            If MyRXYZ(0)(frame) > 0 Then
                MyRXYZ(0)(frame) = (CShort(MyRXYZ(0)(frame)) And 255) * scale
            End If

            ' Steps to the same field in the next frame. If the data ends early the loop stops,
            ' and the remaining frames keep their zero values from the resize.
            dataStartIndex += MyFile.BytesPerFrame
            If dataStartIndex >= dataLength Then Exit For
        Next

        MyDataStillNeedsToBeRead = False
        Return True
    End Function

    Public Sub WriteData(ByRef file As System.IO.Stream, ByVal videoFrame As Integer)
        ReadData()
        ' videoFrame is an absolute frame number and is turned into an array index. Each frame is
        ' written as four 4-byte singles in the order X, Y, Z, R, which matches the floating-point
        ' layout that ReadData reads.
        file.Write(System.BitConverter.GetBytes(MyRXYZ(1)(videoFrame - MyFile.StartFrame)), 0, 4)
        file.Write(System.BitConverter.GetBytes(MyRXYZ(2)(videoFrame - MyFile.StartFrame)), 0, 4)
        file.Write(System.BitConverter.GetBytes(MyRXYZ(3)(videoFrame - MyFile.StartFrame)), 0, 4)
        file.Write(System.BitConverter.GetBytes(MyRXYZ(0)(videoFrame - MyFile.StartFrame)), 0, 4)
    End Sub

    Private Function CreateTrajectoryComponent(ByVal component As EC3DTrajectoryComponent, ByVal index As Integer) As C3DType
        If component = EC3DTrajectoryComponent.XYZ Then
            ' The point is marked occluded when R is negative.
            Return New C3DPoint(MyRXYZ(0)(index) < 0, MyRXYZ(1)(index), MyRXYZ(2)(index), MyRXYZ(3)(index))
        ElseIf component = EC3DTrajectoryComponent.TIME_RELATIVE Then
            ' Time of the frame from the first frame, in seconds
            Return New C3DSingle(index / MyFile.VideoRate)
        Else
            ' Any other component value is used directly as the index into MyRXYZ, so the enum
            ' must map to 0 to 3 in R, X, Y, Z order. Occluded frames give Unknown.
            If MyRXYZ(0)(index) >= 0 Then
                Return New C3DSingle(MyRXYZ(component)(index))
            Else
                Return C3DType.Unknown
            End If
        End If
    End Function

    Private Sub GetNameAndPrefix()
        MyPrefixedName = MyFile.GetParameterValue(GroupName, NameParamName, MyIndex, "?").ToString
        If MyFile.UsesPrefixes = True Then
            ' Splits "prefix:name"; for example "S1:LKNE" gives prefix "S1" and name "LKNE", while
            ' "LKNE" or "a:b:c" keeps the whole label as the name with no prefix.
            Dim parts As String() = MyPrefixedName.Split(New Char() {":"c})
            If parts.Length = 2 Then
                MySubjectPrefix = parts(0)
                MyName = parts(1)
            Else
                MySubjectPrefix = ""
                MyName = MyPrefixedName
            End If
        Else
            MyName = MyPrefixedName
            MySubjectPrefix = ""
        End If
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            ' Parsed lazily the first time the name is read and cached in MyName.
            If MyName = "" Then GetNameAndPrefix()
            Return MyName
        End Get
    End Property

    Public ReadOnly Property Prefix() As String
        Get
            ' A label with no prefix leaves MySubjectPrefix empty, so it is parsed again on every
            ' read.
            If MyFile.UsesPrefixes = True AndAlso MySubjectPrefix = "" Then
                GetNameAndPrefix()
            End If
            Return MySubjectPrefix
        End Get
    End Property

    Protected Overrides Function CreateXML() As System.Xml.Linq.XElement
        If ReadData() = True Then
            ' The element carries the unit and subject as attributes, with one child per array in
            ' R, X, Y, Z order; it is Nothing when the data can't be read.
            Dim xml As XElement = New XElement(<Trajectory Unit=<%= Me.Unit %> Subject=<%= Me.Subject.Name %>/>)
            Dim names As String() = {"R", "X", "Y", "Z"}
            For i As Integer = 0 To 3
                Dim elem As XElement = New XElement(names(i))
                elem.Value = C3DConstants.SingleArrayToString(MyRXYZ(i))
                xml.Add(elem)
            Next
            Return xml
        End If

        Return Nothing

    End Function

    Public ReadOnly Property Subject() As C3DSubject
        Get
            If MyFile.UsesPrefixes = True Then
                Return MyFile.GetSubject(Prefix)
            Else
                Return MyFile.GetSubject(0)
            End If
        End Get
    End Property

    Public Overrides Function Clone(ByVal index As Integer) As C3DBase
        ' Builds a fresh trajectory for the given index on the same file; no sample data is
        ' carried over.
        Return New C3DTrajectory(index, MyFile)
    End Function

    Public Overrides Function GroupName() As String
        Return "POINT"
    End Function

    Protected Overrides Function NameParamName() As String
        Return "LABELS"
    End Function

    Public ReadOnly Property Unit() As String
        Get
            If MyPrefixedName = "" Then GetNameAndPrefix()
            ' The unit comes from the type group that lists this label, and otherwise from
            ' POINT:UNITS, defaulting to "mm".
            Dim typeGroup As C3DTypeGroup = MyFile.GetTypeGroup(MyPrefixedName)
            If Not typeGroup Is Nothing Then
                Return typeGroup.Unit
            Else
                Return MyFile.GetParameterValue("POINT", "UNITS", 0, "mm").ToString()
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property FirstValidFrame() As Integer
        Get
            If ReadData() = False Then Return -1
            ' Returns an absolute frame number, not an array index; -1 means there is no valid
            ' frame or the data could not be read.
            For i As Integer = 0 To MyRXYZ(0).Length - 1
                If MyRXYZ(0)(i) >= 0 Then
                    Return MyFile.StartFrame + i
                End If
            Next
            Return -1
        End Get
    End Property

    Public Overrides ReadOnly Property LastValidFrame() As Integer
        Get
            If ReadData() = False Then Return -1
            For i As Integer = MyRXYZ(0).Length - 1 To 0 Step -1
                If MyRXYZ(0)(i) >= 0 Then
                    Return MyFile.StartFrame + i
                End If
            Next
            Return -1
        End Get
    End Property

    Public Sub ExpandBoundingBox(ByRef bb As C3DBoundingBox)
        If Me.ReadData() = False Then Return
        ' One point is reused for every frame; this works because Expand copies the coordinates
        ' into the box's own corners.
        Dim c As New C3DPoint(False, 0, 0, 0)
        For i As Integer = 0 To MyRXYZ(0).Length - 1
            If MyRXYZ(0)(i) >= 0 Then
                c.SetX(MyRXYZ(1)(i))
                c.SetY(MyRXYZ(2)(i))
                c.SetZ(MyRXYZ(3)(i))
                bb.Expand(c)
            End If
        Next
    End Sub


    Public Function GetPointAt(ByVal frameNumber As Integer) As C3DType
        If Me.ReadData() = False Then Return C3DType.Unknown
        ' frameNumber is absolute and must lie within StartFrame to EndFrame.
        If frameNumber < MyFile.StartFrame OrElse frameNumber > MyFile.EndFrame Then Return C3DType.Unknown
        frameNumber -= MyFile.StartFrame
        Return New C3DPoint(MyRXYZ(0)(frameNumber) < 0, MyRXYZ(1)(frameNumber), MyRXYZ(2)(frameNumber), MyRXYZ(3)(frameNumber))
    End Function

    Public Function GetValueAt(ByVal time As Single, ByVal component As EC3DTrajectoryComponent) As C3DType
        If Me.ReadData() = False Then Return C3DType.Unknown
        ' Works in hundredths of a frame. For example, at 100 Hz with StartFrame 1, time 0.125
        ' gives 1 + 12.5 - 1 = 12.5, so index is 1250, intIndex 12 and subIndex 50.
        Dim index As Integer = CType(100 * (1 + time * MyFile.VideoRate - MyFile.StartFrame), Integer)
        Dim intIndex As Integer = CInt(Math.Floor(index / 100))
        Dim subIndex As Integer = index Mod 100
        If intIndex < 0 OrElse intIndex >= MyRXYZ(0).Length Then Return C3DType.Unknown
        If subIndex = 0 Then
            Return CreateTrajectoryComponent(component, intIndex)
        End If
        ' Interpolation needs the next frame, so a fractional position on the last frame returns
        ' Unknown.
        If intIndex >= MyRXYZ(0).Length - 1 Then Return C3DType.Unknown
        ' Linear blend; 50 hundredths weights frames 12 and 13 by 0.5 each. For points, an
        ' occluded side makes the result occluded.
        Return CreateTrajectoryComponent(component, intIndex) * (100 - subIndex) * 0.01 + _
               CreateTrajectoryComponent(component, intIndex + 1) * subIndex * 0.01
    End Function

    Public Function GetValuesBetween(ByVal time1 As Single, ByVal time2 As Single, ByVal component As EC3DTrajectoryComponent) As C3DType()
        If Me.ReadData() = False Then Return C3DType.UnknownArray
        ' The start is rounded up and the end rounded down, so only whole frames inside the range
        ' are returned. For example, at 100 Hz with StartFrame 1, times 0.125 and 0.25 give
        ' indexes 13 to 25.
        Dim index1 As Integer = CType(Math.Ceiling(1 + time1 * MyFile.VideoRate - MyFile.StartFrame), Integer)
        Dim index2 As Integer = CType(Math.Floor(1 + time2 * MyFile.VideoRate - MyFile.StartFrame), Integer)
        If index1 < 0 OrElse index1 >= MyRXYZ(0).Length Then Return C3DType.UnknownArray
        If index2 >= MyRXYZ(0).Length Then
            ' A range that runs past the end is clipped to the last frame.
            index2 = MyRXYZ(0).Length - 1
        End If
        Dim ret(index2 - index1) As C3DType
        For i As Integer = index1 To index2
            ret(i - index1) = CreateTrajectoryComponent(component, i)
        Next
        Return ret
    End Function

    Public Function GetAllValues(ByVal component As EC3DTrajectoryComponent) As C3DType()
        If Me.ReadData() = False Then Return C3DType.UnknownArray
        Dim ret(MyRXYZ(0).Length - 1) As C3DType
        For i As Integer = 0 To MyRXYZ(0).Length - 1
            ret(i) = CreateTrajectoryComponent(component, i)
        Next
        Return ret
    End Function

    Public Function GetTimeNormalizedValuesBetween(ByVal time1 As Single, ByVal time2 As Single, ByVal sampleCnt As Integer, ByVal component As EC3DTrajectoryComponent) As C3DType()
        ' Each sample goes through GetValueAt, so samples are interpolated, and samples outside
        ' the data come back as Unknown.
        Dim ret(sampleCnt - 1) As C3DType
        For i As Integer = 0 To sampleCnt - 1
            ' Samples are evenly spaced and include both ends; 0 to 1 s with 5 samples gives 0,
            ' 0.25, 0.5, 0.75 and 1. A sampleCnt of 1 gives the value at time1, and 0 an empty array.
            ret(i) = Me.GetValueAt(time1 + (time2 - time1) * i / Math.Max(sampleCnt - 1, 1), component)
        Next
        Return ret
    End Function

End Class
