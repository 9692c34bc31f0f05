''' <summary>
''' Holds one analog channel of a C3D file and decodes its samples lazily from the file's raw byte
''' buffer. DataStartIndex must be set before Length, GetDataAt, WriteData or XML export run,
''' because each of these calls ReadData first. ReadData decodes every frame at once and caches the
''' result. The parameter getters read the ANALOG group at the channel's index on every call.
''' </summary>
Public Class C3DAnalogChannel
    Inherits C3DBase

    ''' <summary>
    ''' Decoded samples, one per analog tick. After a read it holds frame count times
    ''' AnalogToVideoRatio values: frames 1 to 100 at ratio 10 give 1000.
    ''' </summary>
    Dim MyData() As Single = {}
    ''' <summary>
    ''' -1 means not set, and ReadData throws until an offset of zero or more is given.
    ''' </summary>
    Dim MyDataStartIndex As Integer = -1

    Public Sub New(ByVal index As Integer, ByRef file As C3DFile)
        MyBase.New(file, index, True)
    End Sub

    Public ReadOnly Property Length() As Integer
        Get
            ReadData()
            Return MyData.Length
        End Get
    End Property

    Public WriteOnly Property DataStartIndex() As Integer
        Set(ByVal value As Integer)
            MyDataStartIndex = value
        End Set
    End Property

    Public Function GetDataAt(ByVal videoFrame As Integer) As C3DType
        Try
            ReadData()
            ' Takes the first sample of a 1-based video frame, so frame 3 at ratio 10 reads index
            ' 20. Any failure, such as a frame out of range or an unset start index, returns
            ' Unknown instead of throwing.
            Return New C3DSingle(MyData(((videoFrame - 1) * MyFile.AnalogToVideoRatio)))
        Catch ex As Exception
            Return C3DType.Unknown
        End Try
    End Function

    Public Sub ReadData()
        ' The base constructor sets this flag True and the end of this method clears it, so the
        ' buffer is decoded only once.
        If Not MyDataStillNeedsToBeRead Then Exit Sub

        If MyDataStartIndex < 0 Then
            Throw New Exception("ERROR IN ANALOG CHANNEL " + Me.Name + ": INDEX FOR C3D NOT SET")
        End If

        Dim ARV As Integer = MyFile.AnalogToVideoRatio
        Dim TotalPts As Integer = (MyFile.EndFrame - MyFile.StartFrame + 1) * MyFile.AnalogToVideoRatio

        If MyData.Length <> TotalPts Then
            ReDim Preserve MyData(TotalPts - 1)
        End If

        Dim StartIndex As Integer = MyDataStartIndex
        ' Integer samples become (raw - Offset) * GEN_SCALE * SCALE: raw 2100 with offset 2048 and
        ' combined scale 0.5 gives 26. Float samples are copied unscaled.
        Dim CombinedScale As Single = MyFile.GeneralAnalogScale * Me.Scale
        Dim OffsetVal As Integer = Me.Offset
        Dim UseFloats As Boolean = MyFile.UsesFloatingPoint
        Dim Format As EC3DAnalogFormats = MyFile.AnalogFormat
        Dim SizeOfArr As Integer = MyFile.MyC3DData.Length

        For i As Integer = 0 To MyFile.EndFrame - MyFile.StartFrame
            For j As Integer = 0 To ARV - 1
                If UseFloats Then
                    MyData((i * ARV) + j) = C3DFile.ToSingle(MyFile.MyC3DData, StartIndex + (j * 4))
                Else

                    If Format = EC3DAnalogFormats.EC3D_SignedAnalog Then
                        MyData((i * ARV) + j) = (BitConverter.ToInt16(MyFile.MyC3DData, StartIndex + (j * 2)) - OffsetVal) * CombinedScale
                    Else
                        MyData((i * ARV) + j) = (BitConverter.ToUInt16(MyFile.MyC3DData, StartIndex + (j * 2)) - OffsetVal) * CombinedScale
                    End If

                End If
            Next
            StartIndex = StartIndex + MyFile.BytesPerFrame
            ' An early stop leaves the rest of a freshly sized array at zero.
            If StartIndex >= SizeOfArr Then
                Exit For 'just in case the artificial data is too short to cover the whole trial
            End If
        Next

        MyDataStillNeedsToBeRead = False
    End Sub

    Public Sub WriteData(ByRef file As IO.Stream, ByVal videoFrame As Integer)
        ReadData()

        Dim ARV As Integer = MyFile.AnalogToVideoRatio

        For i = 0 To MyFile.AnalogToVideoRatio - 1
            ' Counts from StartFrame: with StartFrame 1, videoFrame 3 and ratio 2 it writes
            ' samples 4 and 5. Each sample is written as a 4-byte single, whatever the source
            ' format.
            file.Write(BitConverter.GetBytes(MyData((ARV * (videoFrame - MyFile.StartFrame)) + i)), 0, 4)
        Next
    End Sub

    Public Overrides Function Clone(ByVal index As Integer) As C3DBase
        ' The copy shares the file but not the decoded data. Its start index is -1 again, so it
        ' must be set before the copy can read.
        Return New C3DAnalogChannel(index, MyFile)
    End Function

    Public Overrides Function GroupName() As String
        Return C3D_ANALOG
    End Function

    Protected Overrides Function NameParamName() As String
        Return C3D_LABELS
    End Function

    Protected Overrides Function CreateXML() As XElement
        Dim xe, xe2 As XElement
        Dim chanName As XName = "AnalogChannel"
        Dim gainName As XName = "Gain"
        Dim scaleName As XName = "Scale"
        Dim offsetName As XName = "Offset"
        Dim unitName As XName = "Unit"

        ReadData()
        xe2 = New XElement(chanName)
        xe2.Add(New XAttribute(gainName, Gain))
        xe2.Add(New XAttribute(scaleName, Scale))
        xe2.Add(New XAttribute(offsetName, Offset))
        xe2.Add(New XAttribute(unitName, Unit))
        ' Copies the attribute-bearing element and sets its text to the samples as {v1 v2 ...}.
        xe = New XElement(xe2)
        xe.Value = C3DConstants.SingleArrayToString(MyData)


        Return xe
    End Function

    'PARAMETER GETTERS
    Public ReadOnly Property Gain() As Integer
        Get
            ' The last argument is the default passed to the lookup: 1, 1.0, 1 and "V" for the
            ' four getters.
            Return MyFile.GetParameterValue(C3D_ANALOG, C3D_GAIN, MyIndex, 1)
        End Get
    End Property

    Public ReadOnly Property Scale() As Single
        Get
            Return MyFile.GetParameterValue(C3D_ANALOG, C3D_SCALE, MyIndex, 1.0)
        End Get
    End Property

    Public ReadOnly Property Offset() As Integer
        Get
            Return MyFile.GetParameterValue(C3D_ANALOG, C3D_OFFSET, MyIndex, 1)
        End Get
    End Property

    Public ReadOnly Property Unit() As String
        Get
            Return MyFile.GetParameterValue(C3D_ANALOG, C3D_UNITS, MyIndex, "V").ToString
        End Get
    End Property

End Class
