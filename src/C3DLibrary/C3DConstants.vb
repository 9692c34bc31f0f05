' Gathers the group and parameter names used to look up C3D metadata, as the analog channel does
' with ANALOG, SCALE and LABELS. Also holds label lists, event and context names, and Windows
' performance-counter imports for timing. The helper functions turn arrays into brace-wrapped text
' with space-separated values for XML output, and write 16-bit values to a stream.
Imports System.Runtime.InteropServices

Public Module C3DConstants


#Region "STUFF RELATED TO C3D FILES AND THEIR PARAMETERS"

    'general file constants
    Friend Const NULLCHAR As Char = Chr(0)
    Friend Const C3D_VALNEBEX_KEY_AT_149 As UInt16 = 12345US
    Friend Const C3D_Extension As String = ".c3d"
    Friend Const C3D_LeftString = "Left"
    Friend Const C3D_RightString = "Right"
    Friend Const C3D_GeneralString = "General"

    ''' <summary>
    ''' These IDs match positions in C3DValnebexEventTypeNames: 0 is "Event", 1 is "Foot Strike" and
    ''' 2 is "Foot Off".
    ''' </summary>
    Friend Const C3D_FootContactID As Integer = 1
    Friend Const C3D_FootOffID As Integer = 2
    Friend Const C3D_GeneralID As Integer = 0

    'constants for parameter reading (what will they be called in the .c3d file?)
    Friend Const C3D_USED As String = "USED"
    ''' <summary>
    ''' Used as the parameter that holds names for items in a group, for example analog channel
    ''' names.
    ''' </summary>
    Friend Const C3D_LABELS As String = "LABELS"
    Friend Const C3D_DESCRIPTIONS As String = "DESCRIPTIONS"
    Friend Const C3D_NAMES As String = "NAMES"
    Friend Const C3D_TRIAL As String = "TRIAL"
    Friend Const C3D_ACTUAL_START_FIELD As String = "ACTUAL_START_FIELD"
    Friend Const C3D_ACTUAL_END_FIELD As String = "ACTUAL_END_FIELD"
    Friend Const C3D_CAMERA_RATE As String = "CAMERA_RATE"
    Friend Const C3D_VIDEO_RATE_DIVIDER As String = "VIDEO_RATE_DIVIDER"

    Friend Const C3D_X_DIRECTION As String = "X_DIRECTION"
    Friend Const C3D_Y_DIRECTION As String = "Y_DIRECTION"
    Friend Const C3D_Z_DIRECTION As String = "Z_DIRECTION"

    Friend Const C3D_SUBJECTS As String = "SUBJECTS"
    Friend Const C3D_IS_STATIC As String = "IS_STATIC"
    Friend Const C3D_USES_PREFIXES As String = "USES_PREFIXES"
    Friend Const C3D_LABEL_PREFIXES As String = "LABEL_PREFIXES"
    Friend Const C3D_MARKER_SETS As String = "MARKER_SETS"
    Friend Const C3D_POINT As String = "POINT"
    Friend Const C3D_FRAMES As String = "FRAMES"
    Friend Const C3D_DATA_START As String = "DATA_START"
    Friend Const C3D_SCALE As String = "SCALE"
    Friend Const C3D_RATE As String = "RATE"
    Friend Const C3D_MOVIE_DELAY As String = "MOVIE_DELAY"
    Friend Const C3D_MOVIE_ID As String = "MOVIE_ID"
    Friend Const C3D_X_SCREEN As String = "X_SCREEN"
    Friend Const C3D_Y_SCREEN As String = "Y_SCREEN"
    Friend Const C3D_UNITS As String = "UNITS"


    Friend Const C3D_TYPE_GROUPS As String = "TYPE_GROUPS"
    Friend Const C3D_TYPE_GROUPS_UNIT_EXTENSION As String = "_UNITS"

    Friend Const C3D_ANALOG As String = "ANALOG"
    Friend Const C3D_GEN_SCALE As String = "GEN_SCALE"
    Friend Const C3D_GAIN As String = "GAIN"
    Friend Const C3D_OFFSET As String = "OFFSET"
    Friend Const C3D_FORMAT As String = "FORMAT"

    Friend Const C3D_FORCE_PLATFORM As String = "FORCE_PLATFORM"
    Friend Const C3D_ZERO As String = "ZERO"
    Friend Const C3D_TYPE As String = "TYPE"
    Friend Const C3D_CORNERS As String = "CORNERS"
    Friend Const C3D_ORIGIN As String = "ORIGIN"
    Friend Const C3D_CHANNEL As String = "CHANNEL"

    Friend Const C3D_EVENT_CONTEXT As String = "EVENT_CONTEXT"
    Friend Const C3D_ICON_IDS As String = "ICON_IDS"
    Friend Const C3D_COLOURS As String = "COLOURS"
    Friend Const C3D_EVENT As String = "EVENT"
    Friend Const C3D_CONTEXTS As String = "CONTEXTS"
    Friend Const C3D_TIMES As String = "TIMES"
    Friend Const C3D_GENERIC_FLAGS As String = "GENERIC_FLAGS"

    Friend Const C3D_ANALYSIS As String = "ANALYSIS"
    Friend Const C3D_VALUES As String = "VALUES"

    Friend C3D_UnsignedParameters As String() = {C3D_ACTUAL_START_FIELD, C3D_ACTUAL_END_FIELD, C3D_FRAMES, C3D_DATA_START}
    ''' <summary>
    ''' The three arrays line up by position, so one index picks a singular name, its plural and its
    ''' unit: index 2 gives MOMENT, MOMENTS and Nmm.
    ''' </summary>
    Friend C3D_TYPEGROUPS As String() = {"ANGLE", "FORCE", "MOMENT", "POWER", "MODELED_MARKER"}
    Friend C3D_TYPEGROUPS_PLURAL As String() = {"ANGLES", "FORCES", "MOMENTS", "POWERS", "MODELED_MARKERS"}
    Friend C3D_TYPEGROUPS_UNITS As String() = {"deg", "N", "Nmm", "W", "mm"}
    Public C3DValnebexContextNames As String() = {C3D_LeftString, C3D_RightString, C3D_GeneralString}
    Public C3DValnebexEventTypeNames As String() = {"Event", "Foot Strike", "Foot Off"}
    Public C3DAddedByProCalc As String = "Added by proCalc"

    'FOR PROCALC
    Friend Const C3D_EVENT_TIME_TOLERANCE_IN_SECONDS As Single = 0.0001
    Public Const C3D_OCCLUDED As String = "OCCLUDED"


    ''' <summary>
    ''' The counter returns raw ticks and the frequency returns ticks per second, so dividing a tick
    ''' difference by the frequency gives seconds. For example, 30000 ticks at a frequency of
    ''' 10000000 is 3 ms.
    ''' </summary>
    <DllImport("Kernel32.dll")> _
    Friend Function QueryPerformanceCounter(ByRef lpPerformanceCount As Long) As Boolean
    End Function

    <DllImport("Kernel32.dll")> _
    Friend Function QueryPerformanceFrequency(ByRef lpFrequency As Long) As Boolean
    End Function

#End Region

    ''' <summary>
    ''' Each row goes in its own braces with values separated by spaces and nothing between rows, so
    ''' a 2x2 array gives {{1 2}{3 4}}. An array with no rows gives {}.
    ''' </summary>
    Friend Function SingleArrayToString(ByRef arr(,) As Single) As String
        Dim toReturn As String = "{"

        For i = 0 To arr.GetLength(0) - 1
            toReturn = toReturn + "{"
            For j = 0 To arr.GetLength(1) - 1
                If j = 0 Then
                    toReturn = toReturn + arr(i, j).ToString
                Else
                    toReturn = toReturn + " " + arr(i, j).ToString
                End If
            Next
            toReturn = toReturn + "}"
        Next

        toReturn = toReturn + "}"
        Return toReturn

    End Function

    ''' <summary>
    ''' A one-dimensional array gives {1.5 2 3}, and an empty array gives {}.
    ''' </summary>
    Friend Function SingleArrayToString(ByRef arr() As Single) As String
        Return "{" + String.Join(" ", Array.ConvertAll(arr, New Converter(Of Single, String)(AddressOf GetString))) + "}"
    End Function

    Friend Function IntegerArrayToString(ByRef arr() As Integer) As String
        Return "{" + String.Join(" ", Array.ConvertAll(arr, New Converter(Of Integer, String)(AddressOf GetString))) + "}"
    End Function

    Friend Function ObjectArrayToString(ByRef arr() As Object) As String
        Return "{" + String.Join(" ", Array.ConvertAll(arr, New Converter(Of Object, String)(AddressOf GetString))) + "}"
    End Function

    ''' <summary>
    ''' An empty format string means the general format in the current culture, so 1.5 may come out
    ''' as 1,5 on some systems.
    ''' </summary>
    Private Function GetString(ByVal s As Single) As String
        Return s.ToString("")
    End Function

    Private Function GetString(ByVal i As Integer) As String
        Return i.ToString
    End Function

    ''' <summary>
    ''' A Nothing element throws here, so object arrays passed in must have no empty entries.
    ''' </summary>
    Private Function GetString(ByVal o As Object) As String
        Return o.ToString
    End Function

    ''' <summary>
    ''' Each byte comes out as a decimal number, for example {0 255 16}.
    ''' </summary>
    Friend Function ByteArrayToString(ByRef arr() As Byte) As String
        Return "{" + String.Join(" ", Array.ConvertAll(arr, New Converter(Of Byte, String)(AddressOf GetString))) + "}"
    End Function

    ''' <summary>
    ''' Writes exactly two bytes in the machine's byte order, with no length or marker before them.
    ''' </summary>
    Friend Sub SaveUInt16(ByRef file As IO.Stream, ByVal value As UInt16)
        file.Write(System.BitConverter.GetBytes(value), 0, 2)
    End Sub

End Module
