Imports System.IO
Imports System.Windows.Forms
Imports GlobalUtilities.Schemes

Public Class SchemeWidgetTests

    ' A scheme saved as <name>.testscheme in a folder of the test's own, holding one colour.
    Private Class TestScheme : Inherits EditableItemBaseClass
        Public Colour As String = ""
        Private ReadOnly MyFolder As String
        Public Sub New(n As String, folder As String)
            MyBase.New(n)
            MyFolder = folder
        End Sub
        Public Overrides Function GetExtension() As String
            Return ".testscheme"
        End Function
        Protected Overrides Function GetFolderName() As String
            ' Rooted, so GetFolder's Path.Combine gives it unchanged.
            Return MyFolder
        End Function
        Public Overrides Function Clone(n As String) As Object
            Return New TestScheme(n, MyFolder)
        End Function
        Public Overrides Sub Initialize()
        End Sub
        Protected Overrides Sub ReadXMLFile()
            Colour = XMLRoot.@Colour
        End Sub
        Protected Overrides Sub SaveXMLFile()
            XMLRoot = <TestScheme Colour=<%= Colour %>/>
        End Sub
        Protected Overrides Function GetSchemeList() As SchemeList
            Return Nothing
        End Function
    End Class

    ' A modal MsgBox would block the test: each one the widget opens is answered at once, and its
    ' caption and text are kept.
    Private Class MessageBoxAnswerer : Implements IDisposable
        Public ReadOnly Shown As New List(Of String)
        Private ReadOnly MyTimer As New Timer With {.Interval = 100}
        Public Sub New(answer As DialogResult)
            AddHandler MyTimer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If f.Modal AndAlso Not f.InvokeRequired AndAlso f.GetType().Name = "MessageBoxForm" Then
                            ' Mono's message box keeps its text in msgbox_text.
                            Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                            Shown.Add(f.Text & ": " & CStr(text.GetValue(f)))
                            f.DialogResult = answer
                        End If
                    Next
                End Sub
            MyTimer.Start()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            MyTimer.Dispose()
        End Sub
    End Class

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "SchemeWidgetTests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Strings As New Resources.ResourceManager("SchemeWidget.Resources", GetType(SchemeWidget.SchemeWidget).Assembly)

    ' Alpha and Beta saved in the folder, loaded as a SchemeList, and a widget shown on a form.
    Private Function ShowWidget(ByRef list As SchemeList, ByRef form As Form) As SchemeWidget.SchemeWidget
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "Alpha.testscheme"), "<TestScheme Colour=""red""/>")
        File.WriteAllText(Path.Combine(Folder, "Beta.testscheme"), "<TestScheme Colour=""blue""/>")
        list = New SchemeList()
        list.LoadSchemes(New TestScheme("Default", Folder))
        Dim widget As New SchemeWidget.SchemeWidget()
        form = New Form()
        form.Controls.Add(widget)
        form.Show()
        Return widget
    End Function

    ' Types over the text of the editable box, as a person would, and presses Enter. Setting Text
    ' to a listed name would select that scheme instead.
    Private Sub TypeNameAndEnter(widget As SchemeWidget.SchemeWidget, name As String)
        Dim dropDown = CType(widget.Controls("DropDown"), ComboBox)
        dropDown.SelectAll()
        dropDown.SelectedText = name
        widget.HandleKeyDownPress(New KeyEventArgs(Keys.Enter))
    End Sub

    <Fact>
    Public Sub SelectsCreatesAndDeletesSchemes()
        Dim list As SchemeList = Nothing, form As Form = Nothing
        Dim widget = ShowWidget(list, form)
        Try
            Dim chosen As New List(Of TestScheme)
            AddHandler widget.NewScheme, Sub(s, e) chosen.Add(e.SelectedScheme)
            widget.Initialize(list, New TestScheme("Default", Folder), "Beta")
            Assert.Equal("Beta", chosen.Single().GetName())
            widget.SelectedItem = "Alpha"
            Assert.Equal("red", chosen.Last().Colour)

            ' New, type a name, Enter: the scheme is added, chosen and opened for editing; Save
            ' writes its file.
            CType(widget.Controls("NewBtn"), Button).PerformClick()
            TypeNameAndEnter(widget, "Gamma")
            Assert.Equal("Gamma", chosen.Last().GetName())
            Assert.True(widget.IsEditing)
            CType(widget.Controls("SaveBtn"), Button).PerformClick()
            Assert.False(widget.IsEditing)
            Assert.True(File.Exists(Path.Combine(Folder, "Gamma.testscheme")))

            widget.SelectedItem = "Alpha"
            Using answerer As New MessageBoxAnswerer(DialogResult.OK)
                widget.DeleteScheme()
                Assert.Equal({"Confirm delete: " & Strings.GetString("ConfirmDeleteScheme") & " Alpha"}, answerer.Shown)
            End Using
            Assert.False(File.Exists(Path.Combine(Folder, "Alpha.testscheme")))
            Assert.Equal({"Beta", "Gamma"}, list.GetNames())
            Assert.Equal("", widget.SelectedItem)
        Finally
            form.Dispose()
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub RefusesNewNamesInUseOrWithIllegalCharacters()
        Dim list As SchemeList = Nothing, form As Form = Nothing
        Dim widget = ShowWidget(list, form)
        Try
            widget.Initialize(list, New TestScheme("Default", Folder), "Alpha")
            Dim chosen As New List(Of String)
            AddHandler widget.NewScheme, Sub(s, e) chosen.Add(e.SelectedScheme.GetName())
            Dim dropDown = CType(widget.Controls("DropDown"), ComboBox)
            Using answerer As New MessageBoxAnswerer(DialogResult.OK)
                CType(widget.Controls("NewBtn"), Button).PerformClick()
                TypeNameAndEnter(widget, "Bad/Name")
                ' Refused, and a new name is asked for again.
                Assert.Equal(Strings.GetString("TypeNameAndEnter"), dropDown.Text)
                TypeNameAndEnter(widget, "Beta")
                Assert.Equal({"Error: " & Strings.GetString("ContainsIllegalChars"),
                              "Error: " & Strings.GetString("NameAlreadyInUse")}, answerer.Shown)
            End Using
            Assert.Equal({"Alpha", "Beta"}, list.GetNames())
            Assert.Empty(chosen)
            Assert.Equal(2, Directory.GetFiles(Folder).Length)
        Finally
            form.Dispose()
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub EndsANewEntryWithNoNameTypedByCancelOrEscape()
        Dim list As SchemeList = Nothing, form As Form = Nothing
        Dim widget = ShowWidget(list, form)
        Try
            widget.Initialize(list, New TestScheme("Default", Folder), "Alpha")
            Dim newBtn = CType(widget.Controls("NewBtn"), Button), cancelBtn = CType(widget.Controls("EditBtn"), Button)
            Using answerer As New MessageBoxAnswerer(DialogResult.OK)
                ' Clicking Cancel takes the focus off the box first: neither the prompt text nor an
                ' emptied box is a name, so Cancel ends the entry.
                newBtn.PerformClick()
                cancelBtn.Focus()
                cancelBtn.PerformClick()
                newBtn.PerformClick()
                TypeNameAndEnter(widget, "")
                cancelBtn.Focus()
                cancelBtn.PerformClick()
                Assert.Equal({"Alpha", "Beta"}, list.GetNames())
                Assert.Equal("Alpha", widget.SelectedItem)
                Assert.True(newBtn.Enabled)

                ' Escape with no scheme left selects none, and New can be clicked again.
                widget.DeleteScheme()
                widget.SelectedItem = "Beta"
                widget.DeleteScheme()
                newBtn.PerformClick()
                widget.HandleKeyDownPress(New KeyEventArgs(Keys.Escape))
                Assert.Equal("", widget.SelectedItem)
                Assert.True(newBtn.Enabled)
                Assert.Equal(2, answerer.Shown.Count)
            End Using
        Finally
            form.Dispose()
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub AsksToSaveAnEditedSchemeOnNewButNotOnceItIsDeleted()
        Dim list As SchemeList = Nothing, form As Form = Nothing
        Dim widget = ShowWidget(list, form)
        Try
            ' A scheme named like the default is listed, so deleting another one selects it.
            File.WriteAllText(Path.Combine(Folder, "Default.testscheme"), "<TestScheme Colour=""grey""/>")
            list.LoadSchemes(New TestScheme("Default", Folder))
            Dim chosen As TestScheme = Nothing
            AddHandler widget.NewScheme, Sub(s, e) chosen = e.SelectedScheme
            widget.Initialize(list, New TestScheme("Default", Folder), "Alpha")

            ' New while Alpha has unsaved changes asks first, and Yes saves them.
            widget.EnterEditMode()
            chosen.Colour = "green"
            Using answerer As New MessageBoxAnswerer(DialogResult.Yes)
                CType(widget.Controls("NewBtn"), Button).PerformClick()
                Assert.Equal({"Save?: " & Strings.GetString("SaveChangesScheme")}, answerer.Shown)
            End Using
            Assert.Contains("green", File.ReadAllText(Path.Combine(Folder, "Alpha.testscheme")))
            widget.HandleKeyDownPress(New KeyEventArgs(Keys.Escape))

            ' Deleting Beta while it has unsaved changes only asks to confirm the deletion.
            widget.SelectedItem = "Beta"
            widget.EnterEditMode()
            chosen.Colour = "green"
            Using answerer As New MessageBoxAnswerer(DialogResult.OK)
                widget.DeleteScheme()
                Assert.Equal({"Confirm delete: " & Strings.GetString("ConfirmDeleteScheme") & " Beta"}, answerer.Shown)
            End Using
            Assert.False(File.Exists(Path.Combine(Folder, "Beta.testscheme")))
            Assert.Equal("Default", widget.SelectedItem)
            Assert.False(widget.IsEditing)
        Finally
            form.Dispose()
            Directory.Delete(Folder, True)
        End Try
    End Sub
End Class
