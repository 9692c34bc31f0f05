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

End Class
