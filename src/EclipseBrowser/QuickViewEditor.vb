' Defines an empty entry type and a scheme type built on the shared editable-scheme base class.
' The scheme gives the base its file extension, folder name and scheme list, and starts with an
' empty QuickViewScheme XML root. Initialization, reading and saving are empty overrides.
Imports GlobalUtilities


Public Class QuickViewEntry


End Class


Public Class QuickViewScheme
    Inherits Schemes.EditableItemBaseClass
    Friend MyQuickViewEntries As New List(Of QuickViewEntry)


    Public Sub New(ByVal name As String)
        MyBase.New(name)
        XMLRoot = New XElement(<QuickViewScheme></QuickViewScheme>)
    End Sub
    Public Overrides Function Clone(ByVal n As String) As Object
        ' Clone only builds a new scheme under the given name, so no entries or XML content are
        ' carried over from this one.
        Return New QuickViewScheme(n)
    End Function
    Public Overrides Function GetExtension() As String
        Return ".QuickViewScheme"
    End Function
    Protected Overrides Function GetFolderName() As String
        Return "QuickViewSchemes"
    End Function
    Protected Overrides Function GetSchemeList() As GlobalUtilities.Schemes.SchemeList
        Return AsmQuickViewSchemes
    End Function
    Public Overrides Sub Initialize()
    End Sub
    Protected Overrides Sub ReadXMLFile()
    End Sub
    Protected Overrides Sub SaveXMLFile()
    End Sub
End Class
