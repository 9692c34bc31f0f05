Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports EclipseBrowser

' Run alone: the Browser's node list, active node and settings are shared by the whole assembly.
<CollectionDefinition("Navigate", DisableParallelization:=True)>
Public Class NavigateCollection
End Class

' The Navigate tab as a person uses it: the Browser in a shown form, opened on Gait/Pat/S1 with the
' trial Walk01 (.Trial.enf, .c3d, .x2d and a "Labelled" version .1.c3d) and the trial TA (TA.c3d only).
' Menu items are clicked, and list and file-watcher events raised, on the Browser's own controls.
<Collection("Navigate")>
Public Class NavigateTests : Implements IDisposable
    Private ReadOnly Sess As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Gait", "Pat", "S1")).FullName
    Private ReadOnly Host As New Form
    Private ReadOnly B As New Browser
    ' Initialize keeps its settings in ~/Valnebex/Eclipse: they are put back afterwards.
    Private ReadOnly Settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Valnebex", "Eclipse", "RegisteredEclipseDatabases.xml")
    Private ReadOnly SavedSettings As String = If(File.Exists(Settings), File.ReadAllText(Settings), Nothing)
    ' Type names of the modal dialogs the Browser opened; each is answered OK at once.
    Private ReadOnly Dialogs As New List(Of String)
    Private ReadOnly Answerer As New Timer With {.Interval = 100}

    Public Sub New()
        Dim db As String = Path.GetDirectoryName(Path.GetDirectoryName(Sess))
        File.WriteAllLines(Path.Combine(db, "Gait.enf"), {"[Node Information]", "TYPE=ECLIPSEDATABASE"})
        File.WriteAllLines(Path.Combine(db, "Pat", "Pat.Patient.enf"), {"[Node Information]", "TYPE=SUBJECT"})
        File.WriteAllLines(Path.Combine(Sess, "S1.Session.enf"), {"[Node Information]", "TYPE=SESSION"})
        File.WriteAllLines(Path.Combine(Sess, "Walk01.Trial.enf"), {"[Node Information]", "TYPE=TRIAL"})
        For Each f In {"Walk01.c3d", "Walk01.x2d", "Walk01.1.c3d", "TA.c3d"}
            File.WriteAllText(Path.Combine(Sess, f), f)
        Next
        AddHandler Answerer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.Modal Then
                        Dialogs.Add(f.GetType().Name)
                        f.DialogResult = DialogResult.OK
                    End If
                Next
            End Sub
        Answerer.Start()
        Host.Controls.Add(B)
        Host.Show()
        Assert.True(B.OpenDatabaseFile(Sess))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answerer.Dispose()
        Host.Close()
        If SavedSettings Is Nothing Then File.Delete(Settings) Else File.WriteAllText(Settings, SavedSettings)
    End Sub

    ' One of the Browser's controls or menu items, by its designer name.
    Private Function Ctl(Of T)(name As String) As T
        Return CType(GetType(Browser).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(B), T)
    End Function

    ' Raises a protected On<event> of a control, as Windows does.
    Private Shared Sub Raise(target As Object, onEvent As String, e As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {e})
    End Sub

    ' Selects the trial in the list and returns its ID.
    Private Function SelectTrial(name As String) As Integer
        Dim id As Integer = B.GetNodeIDFromPath(Path.Combine(Sess, name))
        B.ActivateNode(id)
        Return id
    End Function

    <Fact>
    Public Sub RenamingATrialRenamesAllItsFiles()
        Dim id = SelectTrial("Walk01")
        Dim list = Ctl(Of ListView)("NodeListView")
        Ctl(Of ToolStripMenuItem)("MIRenameNode").PerformClick()
        ' The label editor is closed with the new name.
        Raise(list, "OnAfterLabelEdit", New LabelEditEventArgs(list.SelectedIndices(0), "Walk10"))
        Assert.Equal({"TA.c3d", "Walk10.1.c3d", "Walk10.Trial.enf", "Walk10.c3d", "Walk10.x2d"},
                     Directory.GetFiles(Sess).Select(Function(f) Path.GetFileName(f)).Where(Function(f) Not f.StartsWith("S1.")).OrderBy(Function(f) f, StringComparer.Ordinal))
        Assert.Equal(Path.Combine(Sess, "Walk10"), B.GetNodePath(id))
        Assert.Equal("Walk10", list.SelectedItems(0).SubItems(1).Text)
    End Sub

    <Fact>
    Public Sub RestoreC3DVersionRestoresFromTheVersionItemOnly()
        SelectTrial("Walk01")
        Dim list = Ctl(Of ListView)("NodeListView")
        ' A right click fills the shortcut menu for the selected trial.
        Raise(list, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Ctl(Of ContextMenuStrip)("ShortcutMenu").Close()
        Dim restore = Ctl(Of ToolStripMenuItem)("MIRestoreC3D")
        restore.PerformClick()
        Application.DoEvents()
        Assert.Empty(Dialogs)
        Assert.Equal("Walk01.c3d", File.ReadAllText(Path.Combine(Sess, "Walk01.c3d")))
        Assert.Equal("Labelled", restore.DropDownItems(0).Text)
        restore.DropDownItems(0).PerformClick()
        Assert.Equal({"OverwriteWarning"}, Dialogs)
        Assert.Equal("Walk01.1.c3d", File.ReadAllText(Path.Combine(Sess, "Walk01.c3d")))
    End Sub

    <Fact>
    Public Sub ATrialWhoseLastFileIsDeletedLeavesTheList()
        Dim watcher = Ctl(Of FileSystemWatcher)("FileWatcher")
        For Each f In {"Walk01.x2d", "TA.c3d"}
            File.Delete(Path.Combine(Sess, f))
            Raise(watcher, "OnDeleted", New FileSystemEventArgs(WatcherChangeTypes.Deleted, Sess, f))
        Next
        For i As Integer = 1 To 10
            Application.DoEvents()
        Next
        ' Walk01 keeps its other files; TA has none left.
        Assert.NotEqual(0, B.GetNodeIDFromPath(Path.Combine(Sess, "Walk01")))
        Assert.Equal(0, B.GetNodeIDFromPath(Path.Combine(Sess, "TA")))
    End Sub
End Class
