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
End Class
