''' <summary> Represents a VSK Parameter. </summary>
''' <remarks>
''' Derives from VSKElement which provides a Name and a colour.
''' </remarks>
<DebuggerDisplay("Name = {MyName}, Value = {MyValue}")> _
Public Class VSKParameter
    Inherits VSKElement

    Private MyValue As Double
    ''' <summary>
    ''' Substituted for this parameter's Name in parameter strings; negated when the name is written
    ''' with a leading minus.
    ''' </summary>
    ReadOnly Property Value() As Double
        Get
            Return MyValue
        End Get
    End Property

    ''' <summary> Creates a new instance of a VSKParameter, from an XElement. </summary>
    ''' <param name="xe"> A parameter element; its VALUE is read with the invariant culture. </param>
    Public Sub New(ByRef xe As XElement)
        MyBase.New(xe)
        ' A missing or unreadable VALUE leaves 0.
        Double.TryParse(CType(xe.Attribute("VALUE"), String), Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, MyValue)
    End Sub

End Class
