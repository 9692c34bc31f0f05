Imports System.Windows.Media.Media3D

''' <summary> Represents a marker in a .vsk file. </summary>
''' <remarks>
''' A marker file can have a local XYZ coordinte (for markers belonging to a particular skeletal segment in the model) 
''' or a global XYZ coordinate for skeletal segment independent markers. This class represents them both. If LocalXYZ
''' is 0,0,0 then XYZ is a global coordinate, otherwise it is a local coordinate.
''' <br/> A radius is defined for each marker. In StanWin this was in 1000ths of a millimeter.
''' </remarks>
Public Class VSKMarker
    Inherits VSKElement

    Private MarkerStatusStrings As String()

    Private MySegment As VSKSegment

    Private MyRadius As Double

    Private MyLocalXYZ As Point3D
    ''' <summary> Retrieves the Local XYZ coordinate of the Marker. </summary>
    ReadOnly Property LocalPosition As Point3D
        Get
            Return MyLocalXYZ
        End Get
    End Property
    ''' <summary> Retrieves the Global XYZ Coordinate of the Marker. </summary>
    ReadOnly Property GlobalPosition As Point3D
        Get
            ' Only this segment's matrix is applied; parent segments are not composed in.
            If MySegment IsNot Nothing Then
                Return MySegment.Matrix.Transform(MyLocalXYZ)
            Else
                ' Without a segment the stored coordinate is taken as already global.
                Return MyLocalXYZ
            End If
        End Get
    End Property
    ReadOnly Property GlobalPositionWithZOffset As Point3D
        Get
            ' The offset is Shared, so one value applies to every marker of every loaded file.
            Return GlobalPosition - VSKMarker.MarkerWithLowestZCoordinate
        End Get
    End Property

    ''' <summary> Set by VSKFile to the global position of the lowest marker it loaded. </summary>
    Friend Shared MarkerWithLowestZCoordinate As Point3D
    ReadOnly Property Radius() As Double
        Get
            Return MyRadius
        End Get
    End Property

    Enum MarkerStatus
        MarkerRequired
        MarkerOptional
        MarkerConstraint
        MarkerMissing
        MarkerMissingConstraint
        Unknown
        MODELLED
    End Enum

    Private MyMarkerStatus As MarkerStatus
    ''' <summary> Retrieves the status of the marker. </summary>
    ReadOnly Property Status() As MarkerStatus
        Get
            Return MyMarkerStatus
        End Get
    End Property

    ''' <summary> Creates a new instance of a VSKMarker, from an XElement. </summary>
    ''' <param name="xe"> A Marker element </param>
    ''' <param name="segmentList"> The segments of the file, searched for the marker's SEGMENT </param>
    Public Sub New(ByRef xe As XElement, ByRef segmentList As List(Of VSKSegment))
        MyBase.New(xe)
        ' The STATUS values, in the order of MarkerStatus; any other value gives Unknown.
        MarkerStatusStrings = New String() {"required", "optional", "constraint", "missing", "missingconstraint", "unknown", "modelled"}

        ' No SEGMENT, or one not in the list, leaves MySegment Nothing, so POSITION is global.
        Dim segmentName = CType(xe.Attribute("SEGMENT"), String)
        MySegment = segmentList.Find(Function(item As VSKSegment) item.Name = segmentName)
        MyLocalXYZ = GetPosition(CType(xe.Attribute("POSITION"), String))
        Double.TryParse(CType(xe.Attribute("RADIUS"), String), Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, MyRadius)

        Dim status = Array.IndexOf(MarkerStatusStrings, If(CType(xe.Attribute("STATUS"), String), "").ToLowerInvariant())
        MyMarkerStatus = If(status >= 0, CType(status, MarkerStatus), MarkerStatus.Unknown)
    End Sub

End Class
