''' <summary>
''' Base value type of the library, whose arithmetic operators forward to protected Plus, Minus,
''' Mult and Div overrides that by default return the shared Unknown value. Dispatch is on the left
''' operand only, so for example point * 0.5 uses C3DPoint's Mult(Double), while a combination a
''' subclass doesn't override yields Unknown. The subclasses are a 3D point carrying an occlusion
''' flag, a single, a string, an axis-aligned bounding box, and the unknown value, which refuses
''' every conversion. Validity, numeric conversion and string round-tripping are required of every
''' subclass, and conversions that don't apply throw.
''' </summary>
Public MustInherit Class C3DType

    ''' <summary>
    ''' Shared instance returned for unsupported operations and for lookups that are out of range or
    ''' unreadable.
    ''' </summary>
    Public Shared Unknown As New C3DUnknownValue
    ''' <summary>
    ''' Zero-length array, since an upper bound of -1 gives no elements.
    ''' </summary>
    Public Shared UnknownArray(-1) As C3DUnknownValue

    'Operators of C3DType class itself
    Protected Overridable Function Plus(ByRef other As C3DType) As C3DType
        Return Unknown
    End Function
    Protected Overridable Function Minus(ByRef other As C3DType) As C3DType
        Return Unknown
    End Function
    Protected Overridable Function Mult(ByRef other As C3DType) As C3DType
        Return Unknown
    End Function
    Protected Overridable Function Div(ByRef other As C3DType) As C3DType
        Return Unknown
    End Function

    'Operators of C3DType class with double
    Protected Overridable Function Plus(ByRef d As Double) As C3DType
        Return Unknown
    End Function
    Protected Overridable Function Minus(ByRef d As Double) As C3DType
        Return Unknown
    End Function
    Protected Overridable Function Mult(ByRef d As Double) As C3DType
        Return Unknown
    End Function
    Protected Overridable Function Div(ByRef d As Double) As C3DType
        Return Unknown
    End Function

    ''' <summary>
    ''' Each operator calls the left operand's method; no overload here takes a Double as the left
    ''' operand.
    ''' </summary>
    Public Overloads Shared Operator +(ByVal o1 As C3DType, ByVal o2 As C3DType) As C3DType
        Return o1.Plus(o2)
    End Operator
    Public Overloads Shared Operator -(ByVal o1 As C3DType, ByVal o2 As C3DType) As C3DType
        Return o1.Minus(o2)
    End Operator
    Public Overloads Shared Operator *(ByVal o1 As C3DType, ByVal o2 As C3DType) As C3DType
        Return o1.Mult(o2)
    End Operator
    Public Overloads Shared Operator /(ByVal o1 As C3DType, ByVal o2 As C3DType) As C3DType
        Return o1.Div(o2)
    End Operator

    Public Overloads Shared Operator +(ByVal o1 As C3DType, ByVal o2 As Double) As C3DType
        Return o1.Plus(o2)
    End Operator
    Public Overloads Shared Operator -(ByVal o1 As C3DType, ByVal o2 As Double) As C3DType
        Return o1.Minus(o2)
    End Operator
    Public Overloads Shared Operator *(ByVal o1 As C3DType, ByVal o2 As Double) As C3DType
        Return o1.Mult(o2)
    End Operator
    Public Overloads Shared Operator /(ByVal o1 As C3DType, ByVal o2 As Double) As C3DType
        Return o1.Div(o2)
    End Operator

    ''' <summary>
    ''' Only C3DPoint overrides X, Y and Z in this file; every other value reports NaN.
    ''' </summary>
    Public Overridable ReadOnly Property X() As Single
        Get
            Return Single.NaN
        End Get
    End Property

    Public Overridable ReadOnly Property Y() As Single
        Get
            Return Single.NaN
        End Get
    End Property

    Public Overridable ReadOnly Property Z() As Single
        Get
            Return Single.NaN
        End Get
    End Property

    Public MustOverride Function IsValid() As Boolean

    Public MustOverride Function ToSingle() As Single
    Public MustOverride Function ToDouble() As Double

    Public MustOverride Overrides Function ToString() As String
    Public MustOverride Function FromString(ByVal str As String) As Boolean

End Class


''' <summary>
''' A 3D coordinate plus an occlusion flag; the flag is carried through arithmetic so that missing
''' data stays marked.
''' </summary>
<DebuggerDisplay("Occluded = {MyIsOccluded}, X = {MyPt(0)}, Y = {MyPt(1)}, Z = {MyPt(2)}")> _
Public Class C3DPoint
    Inherits C3DType

    ''' <summary>
    ''' Occluded point at the origin.
    ''' </summary>
    Public Shared UnknownPoint As New C3DPoint(True, 0, 0, 0)

    ''' <summary>
    ''' Index 0 is X, 1 is Y and 2 is Z.
    ''' </summary>
    Private MyPt(2) As Single
    Private MyIsOccluded As Boolean

    Public Sub New(ByVal occluded As Boolean, ByVal x As Single, ByVal y As Single, ByVal z As Single)
        MyIsOccluded = occluded
        MyPt(0) = x
        MyPt(1) = y
        MyPt(2) = z
    End Sub

    ''' <summary>
    ''' Copies a point; any other value leaves the origin, not occluded.
    ''' </summary>
    Public Sub New(ByRef point As C3DType)
        Dim p As C3DPoint = TryCast(point, C3DPoint)
        If Not p Is Nothing Then
            MyPt(0) = p.MyPt(0)
            MyPt(1) = p.MyPt(1)
            MyPt(2) = p.MyPt(2)
            MyIsOccluded = p.MyIsOccluded
        End If
    End Sub

    ''' <summary>
    ''' comp must be 0 to 2, or the array access throws.
    ''' </summary>
    Public Function GetValue(ByVal comp As Integer) As Single
        Return MyPt(comp)
    End Function
    Public Sub SetX(ByVal newX As Single)
        MyPt(0) = newX
    End Sub
    Public Sub SetY(ByVal newY As Single)
        MyPt(1) = newY
    End Sub
    Public Sub SetZ(ByVal newZ As Single)
        MyPt(2) = newZ
    End Sub

    Public Overrides ReadOnly Property X() As Single
        Get
            Return MyPt(0)
        End Get
    End Property
    Public Overrides ReadOnly Property Y() As Single
        Get
            Return MyPt(1)
        End Get
    End Property
    Public Overrides ReadOnly Property Z() As Single
        Get
            Return MyPt(2)
        End Get
    End Property

    Public Overrides Function FromString(ByVal str As String) As Boolean

    End Function

    ''' <summary>
    ''' A point is valid unless it is occluded.
    ''' </summary>
    Public Overrides Function IsValid() As Boolean
        Return MyIsOccluded = False
    End Function

    Public Overrides Function ToSingle() As Single
        Throw New Exception("FAILED TO CAST C3DPoint TO C3DSingle in class C3DPoint")
    End Function

    Public Overrides Function ToDouble() As Double
        Throw New Exception("FAILED TO CAST C3DPoint TO C3DDouble in class C3DPoint")
    End Function

    ''' <summary>
    ''' Occluded points print as "OCCLUDED" instead of their coordinates.
    ''' </summary>
    Public Overrides Function ToString() As String
        If MyIsOccluded Then
            Return "OCCLUDED"
        End If
        Return C3DConstants.SingleArrayToString(MyPt)
    End Function

    ''' <summary>
    ''' The sum is occluded if either operand is, and a non-point operand falls back to the base
    ''' method and gives Unknown.
    ''' </summary>
    Protected Overrides Function Plus(ByRef other As C3DType) As C3DType
        Dim o As C3DPoint = TryCast(other, C3DPoint)
        If Not o Is Nothing Then
            Return New C3DPoint(MyIsOccluded Or o.MyIsOccluded, MyPt(0) + o.MyPt(0), MyPt(1) + o.MyPt(1), MyPt(2) + o.MyPt(2))
        End If
        Return MyBase.Plus(other)
    End Function

    Protected Overrides Function Minus(ByRef other As C3DType) As C3DType
        Dim o As C3DPoint = TryCast(other, C3DPoint)
        If Not o Is Nothing Then
            Return New C3DPoint(MyIsOccluded Or o.MyIsOccluded, MyPt(0) - o.MyPt(0), MyPt(1) - o.MyPt(1), MyPt(2) - o.MyPt(2))
        End If
        Return MyBase.Minus(other)
    End Function

    ''' <summary>
    ''' Scales each coordinate and keeps the flag; point times point is not overridden, so it
    ''' returns Unknown.
    ''' </summary>
    Protected Overrides Function Mult(ByRef d As Double) As C3DType
        Return New C3DPoint(MyIsOccluded, CType(MyPt(0) * d, Single), CType(MyPt(1) * d, Single), CType(MyPt(2) * d, Single))
    End Function

    ''' <summary>
    ''' Dividing by zero follows single-precision rules and gives infinities or NaN rather than
    ''' throwing.
    ''' </summary>
    Protected Overrides Function Div(ByRef d As Double) As C3DType
        Return New C3DPoint(MyIsOccluded, CType(MyPt(0) / d, Single), CType(MyPt(1) / d, Single), CType(MyPt(2) / d, Single))
    End Function

End Class


<DebuggerDisplay("Value = {MySingle}")> _
Public Class C3DSingle
    Inherits C3DType

    Private MySingle As Single = 0

    ''' <summary>
    ''' The other operand is converted with ToSingle, so strings are parsed, while points, boxes and
    ''' Unknown throw.
    ''' </summary>
    Protected Overrides Function Plus(ByRef other As C3DType) As C3DType
        Return New C3DSingle(MySingle + other.ToSingle)
    End Function

    Protected Overrides Function Minus(ByRef other As C3DType) As C3DType
        Return New C3DSingle(MySingle - other.ToSingle)
    End Function

    Protected Overrides Function Mult(ByRef other As C3DType) As C3DType
        Return New C3DSingle(MySingle * other.ToSingle)
    End Function

    Protected Overrides Function Div(ByRef other As C3DType) As C3DType
        Return New C3DSingle(MySingle / other.ToSingle)
    End Function

    ''' <summary>
    ''' The result is computed in Double and stored as Single.
    ''' </summary>
    Protected Overrides Function Plus(ByRef d As Double) As C3DType
        Return New C3DSingle(MySingle + d)
    End Function

    Protected Overrides Function Minus(ByRef d As Double) As C3DType
        Return New C3DSingle(MySingle - d)
    End Function

    Protected Overrides Function Mult(ByRef d As Double) As C3DType
        Return New C3DSingle(MySingle * d)
    End Function

    Protected Overrides Function Div(ByRef d As Double) As C3DType
        Return New C3DSingle(MySingle / d)
    End Function

    ''' <summary>
    ''' NaN is the only invalid single value.
    ''' </summary>
    Public Overrides Function IsValid() As Boolean
        Return Double.IsNaN(MySingle) = False
    End Function

    Public Sub New(ByVal value As Single)
        MySingle = value
    End Sub


    ''' <summary>
    ''' Converts any value through its ToSingle, so the same throwing rules apply.
    ''' </summary>
    Public Sub New(ByRef value As C3DType)
        MySingle = value.ToSingle()
    End Sub

    Public Overrides Function ToSingle() As Single
        Return MySingle
    End Function

    Public Overrides Function ToString() As String
        Return MySingle.ToString
    End Function

    Public Overrides Function FromString(ByVal str As String) As Boolean
        ' On failure TryParse sets the value to 0 and returns False.
        Return Single.TryParse(str, MySingle)
    End Function

    Public Overrides Function ToDouble() As Double
        Return MySingle
    End Function

End Class

<DebuggerDisplay("Value = {MyString}")> _
Public Class C3DString
    Inherits C3DType

    Private MyString As String

    Public Sub New(ByVal value As String)
        MyString = value
    End Sub

    Public Sub New(ByRef value As C3DType)
        MyString = value.ToString
    End Sub

    ''' <summary>
    ''' Any string, including an empty one, counts as valid.
    ''' </summary>
    Public Overrides Function IsValid() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Parses the text and throws when it isn't a number.
    ''' </summary>
    Public Overrides Function ToSingle() As Single
        Dim s As Single
        If Single.TryParse(MyString, s) Then
            Return s
        Else
            Throw New Exception("FAILED TO CAST String TO Single: COULD NOT PARSE IN CLASS C3DString")
        End If
    End Function

    Public Overrides Function ToDouble() As Double
        Dim d As Double
        If Double.TryParse(MyString, d) Then
            Return d
        Else
            Throw New Exception("FAILED TO CAST String TO Double: COULD NOT PARSE IN CLASS C3DString")
        End If
    End Function

    Public Overrides Function ToString() As String
        Return MyString
    End Function

    Public Overrides Function FromString(ByVal str As String) As Boolean
        MyString = str
        Return True
    End Function
End Class

<DebuggerDisplay("Xmin = {MyMin.X}, Ymin = {MyMin.Y}, ZMin = {MyMin.Z}, Xmax = {MyMax.X}, Ymax = {MyMax.Y}, Zmax = {MyMax.Z}")> _
Public Class C3DBoundingBox
    Inherits C3DType

    ''' <summary>
    ''' Starts inverted, with the minimum at the largest single and the maximum at the smallest, so
    ''' the first Expand sets both corners; until then MinPoint is greater than MaxPoint.
    ''' </summary>
    Private MyMin As New C3DPoint(False, Single.MaxValue, Single.MaxValue, Single.MaxValue)
    Private MyMax As New C3DPoint(False, Single.MinValue, Single.MinValue, Single.MinValue)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the box's own corner object, so changing it changes the box.
    ''' </summary>
    Public ReadOnly Property MinPoint() As C3DPoint
        Get
            Return MyMin
        End Get
    End Property

    Public ReadOnly Property MaxPoint() As C3DPoint
        Get
            Return MyMax
        End Get
    End Property

    ''' <summary>
    ''' Deep-copies both corners of another box; any other value leaves a new empty box.
    ''' </summary>
    Public Sub New(ByRef value As C3DType)
        Dim bb As C3DBoundingBox = TryCast(value, C3DBoundingBox)
        If Not bb Is Nothing Then
            MyMin = New C3DPoint(CType(bb.MyMin, C3DType))
            MyMax = New C3DPoint(CType(bb.MyMax, C3DType))
        End If
    End Sub

    Public Overrides Function IsValid() As Boolean
        Return True
    End Function

    Public Sub Expand(ByRef point As C3DPoint)
        ' Occluded points are ignored. Each axis is widened on its own: expanding an empty box by
        ' (1,5,2) and then (3,0,2) gives min (1,0,2) and max (3,5,2).
        If point.IsValid() = False Then Return
        If point.X < MyMin.X Then MyMin.SetX(point.X)
        If point.Y < MyMin.Y Then MyMin.SetY(point.Y)
        If point.Z < MyMin.Z Then MyMin.SetZ(point.Z)
        If point.X > MyMax.X Then MyMax.SetX(point.X)
        If point.Y > MyMax.Y Then MyMax.SetY(point.Y)
        If point.Z > MyMax.Z Then MyMax.SetZ(point.Z)
    End Sub

    Public Overrides Function ToSingle() As Single
        Throw New Exception("FAILED TO CAST C3DBoundingBox TO Single")
    End Function

    Public Overrides Function ToDouble() As Double
        Throw New Exception("FAILED TO CAST C3DBoundingBox TO Double")
    End Function

    ''' <summary>
    ''' Minimum corner, a space, then the maximum corner.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return MyMin.ToString & " " & MyMax.ToString
    End Function

    Public Overrides Function FromString(ByVal str As String) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' The shared Unknown marker, which is never valid and refuses every conversion.
''' </summary>
Public Class C3DUnknownValue
    Inherits C3DType


    Public Overrides Function IsValid() As Boolean
        Return False
    End Function

    Public Overrides Function ToSingle() As Single
        Throw New Exception("ILLEGAL CAST TO Single FROM CLASS C3DUnknownValue")
    End Function

    Public Overrides Function ToDouble() As Double
        Throw New Exception("ILLEGAL CAST TO Double FROM CLASS C3DUnknownValue")
    End Function

    Public Overrides Function ToString() As String
        ' Even ToString throws, so printing or concatenating Unknown raises an exception; check
        ' IsValid first.
        Throw New Exception("ILLEGAL CAST TO String FROM CLASS C3DUnknownValue")
    End Function


    Public Overrides Function FromString(ByVal str As String) As Boolean
        Return False
    End Function
End Class
