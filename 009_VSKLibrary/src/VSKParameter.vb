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

End Class
