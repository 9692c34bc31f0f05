Imports System.IO
Imports GlobalUtilities

Public Class SchemeListTests
    ' GetFolderName returns this absolute path, so GetFolder's Path.Combine yields it whatever Utils says.
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly List As New SchemeList

    Private Class TestScheme : Inherits EditableItemBaseClass
        Public Value As String = "initial"
        Private ReadOnly Owner As SchemeListTests
        Public Sub New(n As String, o As SchemeListTests)
            MyBase.New(n) : Owner = o
        End Sub
        Public Overrides Function GetExtension() As String
            Return ".TestScheme"
        End Function
        Protected Overrides Function GetFolderName() As String
            Return Owner.Dir
        End Function
        Public Overrides Function Clone(n As String) As Object
            Return New TestScheme(n, Owner)
        End Function
        Public Overrides Sub Initialize()
        End Sub
        Protected Overrides Sub ReadXMLFile()
            Value = XMLRoot.@Value
        End Sub
        Protected Overrides Sub SaveXMLFile()
            XMLRoot = <Scheme Value=<%= Value %>/>
        End Sub
        Protected Overrides Function GetSchemeList() As SchemeList
            Return Owner.List
        End Function
    End Class

    ' Writes <name>.TestScheme files (Value "<name>-v") and loads the folder into List.
    Private Function LoadFolder(force As Boolean, ParamArray names() As String) As TestScheme
        If names.Length > 0 Then Directory.CreateDirectory(Dir)
        For Each n In names
            File.WriteAllText(Path.Combine(Dir, n & ".TestScheme"), $"<Scheme Value=""{n}-v"" BaseScheme=""""/>")
        Next
        Dim def As New TestScheme("Default", Me)
        List.LoadSchemes(def, force)
        Return def
    End Function

    <Fact>
    Public Sub LoadsFolderDefaultFirstAndFindsByName()
        LoadFolder(True, "Alpha", "Default", "Beta")
        Assert.Equal("Default", List(0).ToString())
        Assert.Equal({"Alpha", "Beta", "Default"}, List.GetNames().OrderBy(Function(n) n))
        Assert.Equal("Beta-v", CType(List.GetScheme("Beta"), TestScheme).Value)
        Assert.True(List.Contains("Alpha"))
        Assert.False(List.Contains("alpha"))
        Assert.Same(List(0), List.GetScheme("Missing"))
        Assert.False(List.GetScheme("Alpha").HasChanged())
    End Sub

    <Fact>
    Public Sub DefaultItemItselfFillsAMissingFolderOrMissingDefault()
        Dim def = LoadFolder(True)
        Assert.True(Directory.Exists(Dir))
        Assert.Same(def, Assert.Single(List.Cast(Of Object)))
        def = LoadFolder(True, "Alpha")
        Assert.Equal({"Default", "Alpha"}, List.GetNames())
        Assert.Same(def, List(0))
    End Sub

    <Fact>
    Public Sub SchemeSavesBackChanged()
        LoadFolder(False, "Alpha")
        Dim a As TestScheme = List.GetScheme("Alpha")
        a.Value = "changed"
        Assert.True(a.HasChanged())
        a.Save()
        LoadFolder(False)
        Assert.Equal("changed", CType(List.GetScheme("Alpha"), TestScheme).Value)
        Assert.False(List.GetScheme("Alpha").HasChanged())
    End Sub
End Class
