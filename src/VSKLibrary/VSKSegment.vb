Imports System.Windows.Media.Media3D

''' <summary> Represents a Chord or Segment in a .vsk file. </summary>
''' <remarks>
''' A segment contains the following elements. A 'Joint' and a set of Bone Resource Files.
''' <list type="bullet">
''' <item>A 'Bone' element describes how the Bone is attached to the global coordinate system. The
''' element is not present in a 'Normal' chord.</item>
''' <item>Joints describe how Bones are attached (or connected) to each other in a Normal chord. The element is not 
''' present in a Global chord.</item>
''' <item><para>
''' Bone Resource Files are used for modeling the bones on the body. For Global chords they are separate i.e.
''' not attached to any other bone or joint. For Normal chords they are typically attached to joints and used
''' to model the soft issue of the body, that deforms with movement of the body.</para>
''' <para> This object contains the data for a single Joint file element of a chord. Changes in the descriptors
''' (position etc.) resulting from bone movement will be captured on a frame by frame basis in the .Dff file
''' corresponding to the acquisition.</para></item>
''' </list>
''' </remarks>
Public Class VSKSegment
    Inherits VSKElement

    ''' <summary>
    ''' Nothing for the root segment of the skeleton.
    ''' </summary>
    Private MyParent As VSKSegment

    Private MyBoundingBox() As Point3D


    ''' <summary> Retrieves the Matrix transform for the segment. </summary>
    ReadOnly Property Matrix() As Matrix3D
        Get
            ' VSKMarker.GlobalPosition applies this matrix alone to local positions, so it must
            ' hold the full world transform; MyParent's matrix is not combined with it.
            Return MyMatrix
        End Get
    End Property
    Private MyMatrix As Matrix3D

    ''' <summary> Creates a new instance of a VSKSegment, from an XElement. </summary>
    ''' <param name="xe"> A Segment element </param>
    ''' <param name="parent"> The parent segment, Nothing for the root </param>
    ''' <param name="parameterList"> The parameters that POSITION, ORIENTATION and BOUNDS may name </param>
    Public Sub New(ByRef xe As XElement, ByRef parent As VSKSegment, ByRef parameterList As List(Of VSKParameter))
        MyBase.New(xe)
        MyParent = parent

        ' BOUNDS holds two corners, "x1 y1 z1 x2 y2 z2", in the segment's own frame.
        Dim bounds = ResolveParameterString(CType(xe.Attribute("BOUNDS"), String), parameterList)
        If bounds.Length = 6 Then MyBoundingBox = New Point3D() {New Point3D(bounds(0), bounds(1), bounds(2)), New Point3D(bounds(3), bounds(4), bounds(5))}

        ' ORIENTATION is a helical vector (its direction the axis, its length the angle in radians)
        ' and POSITION the offset, both relative to the parent; appending the parent's matrix makes
        ' this the world transform. A missing attribute leaves that part out.
        Dim o = ResolveParameterString(CType(xe.Attribute("ORIENTATION"), String), parameterList)
        Dim axis = If(o.Length = 3, New Vector3D(o(0), o(1), o(2)), New Vector3D())
        If axis.Length > 0 Then MyMatrix.Rotate(New Quaternion(axis, axis.Length * 180.0 / Math.PI))
        Dim p = ResolveParameterString(CType(xe.Attribute("POSITION"), String), parameterList)
        If p.Length = 3 Then MyMatrix.Translate(New Vector3D(p(0), p(1), p(2)))
        If MyParent IsNot Nothing Then MyMatrix.Append(MyParent.Matrix)
    End Sub

End Class
