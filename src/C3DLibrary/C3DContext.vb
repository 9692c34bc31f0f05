' Wraps one entry of a C3D file's EVENT_CONTEXT parameter group, identified by its position
' MyIndex. The icon id and colour are read from the owning file on each access rather than stored
' here. CreateXML turns them into a Context element.
Imports System.Xml.Linq

Public Class C3DContext
    Inherits C3DBase

    Public Sub New(ByVal index As Integer, ByRef file As C3DFile)
        MyBase.New(file, index, False)
    End Sub

    Public Overrides Function Clone(ByVal index As Integer) As C3DBase
        Return New C3DContext(index, MyFile)
    End Function

    Public Overrides Function GroupName() As String
        Return "EVENT_CONTEXT"
    End Function

    Protected Overrides Function NameParamName() As String
        Return "LABELS"
    End Function

    Public ReadOnly Property IconID() As Integer
        Get
            Return MyFile.GetParameterValue(GroupName(), "ICON_IDS", MyIndex, -1)
        End Get
    End Property

    Public ReadOnly Property Colour() As System.Drawing.Color
        Get
            Dim RGB() As Int16 = MyFile.GetParameterValue(GroupName(), "COLOURS", MyIndex, Nothing)
            If RGB Is Nothing Then Return System.Drawing.Color.White
            ' COLOURS holds one array of at least three components per context, used as red, green
            ' and blue; for example {255, 0, 0} gives pure red. A context with no COLOURS entry
            ' shows as white.
            Return System.Drawing.Color.FromArgb(RGB(0), RGB(1), RGB(2))
        End Get
    End Property

    Protected Overrides Function CreateXML() As XElement
        Dim MyXMLElement As XElement = <Context IconID=<%= IconID %> RGB=<%= Colour.ToArgb %>/>

        Return New XElement(MyXMLElement)
    End Function

End Class
