Imports System.Windows.Media.Media3D

''' <summary> Represents a Stick or zero length joint in a .vsk file. </summary>
''' <remarks>
''' A stick consists of two VSKMarkers.
''' </remarks>
Public Class VSKStick
    Inherits VSKElement

    Private MyMarker1 As VSKMarker
    ReadOnly Property Position() As Point3D
        Get
            Return MyMarker1.GlobalPosition
        End Get
    End Property
    Private MyMarker2 As VSKMarker
    ReadOnly Property Direction() As Vector3D
        Get
            ' Not normalised: its length is the distance between the markers, zero when they
            ' coincide. Both markers must be set or these properties throw.
            Return MyMarker2.GlobalPosition - MyMarker1.GlobalPosition
        End Get
    End Property

    ReadOnly Property Marker1() As String
        Get
            Return MyMarker1.Name
        End Get
    End Property
    ReadOnly Property Marker2() As String
        Get
            Return MyMarker2.Name
        End Get
    End Property

    ''' <summary> Creates a new instance of a VSKStick, from an XElement. </summary>
    ''' <param name="xe"> A Stick element </param>
    ''' <param name="markerList"> The markers of the file, searched for MARKER1 and MARKER2 </param>
    Public Sub New(ByRef xe As XElement, ByRef markerList As List(Of VSKMarker))
        MyBase.New(xe)
        Dim name1 = CType(xe.Attribute("MARKER1"), String)
        Dim name2 = CType(xe.Attribute("MARKER2"), String)
        MyMarker1 = markerList.Find(Function(item As VSKMarker) item.Name = name1)
        MyMarker2 = markerList.Find(Function(item As VSKMarker) item.Name = name2)
    End Sub
End Class
