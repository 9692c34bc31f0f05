Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports EclipseBrowser

' Run alone: the Browser's node list, active node and settings are shared by the whole assembly.
<CollectionDefinition("Navigate", DisableParallelization:=True)>
Public Class NavigateCollection
End Class

' The Navigate tab as a person uses it: the Browser in a shown form, opened on Gait/Pat/S1 with the
' trial Walk01 (.Trial.enf made in 2020 with force plate 1 Left, .c3d, .x2d and a "Labelled" version
' .1.c3d) and the newer trial TA (TA.c3d only).
' Menu items are clicked, and list and file-watcher events raised, on the Browser's own controls.
<Collection("Navigate")>
Public Class NavigateTests : Implements IDisposable
    Private ReadOnly Sess As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Gait", "Pat", "S1")).FullName
    Private ReadOnly Pat As String = Path.GetDirectoryName(Sess)
    Private ReadOnly Db As String = Path.GetDirectoryName(Pat)
    Private ReadOnly Host As New Form
    Private ReadOnly B As New Browser
    ' Initialize keeps its settings in ~/Valnebex/Eclipse: they are put back afterwards.
    Private ReadOnly Settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Valnebex", "Eclipse", "RegisteredEclipseDatabases.xml")
    Private ReadOnly SavedSettings As String = If(File.Exists(Settings), File.ReadAllText(Settings), Nothing)
    ' Type names of the modal dialogs the Browser opened; each is answered at once by its accept
    ' button (Yes in a message box), else OK. Typed is first typed into an EnterTextDialog.
    Private ReadOnly Dialogs As New List(Of String)
    Private Typed As String
    Private ReadOnly Answerer As New Timer With {.Interval = 100}

    Public Sub New()
        File.WriteAllLines(Path.Combine(Db, "Gait.enf"), {"[Node Information]", "TYPE=ECLIPSEDATABASE"})
        File.WriteAllLines(Path.Combine(Pat, "Pat.Patient.enf"), {"[Node Information]", "TYPE=SUBJECT"})
        File.WriteAllLines(Path.Combine(Sess, "S1.Session.enf"), {"[Node Information]", "TYPE=SESSION"})
        File.WriteAllLines(Path.Combine(Sess, "Walk01.Trial.enf"), {"[Node Information]", "TYPE=TRIAL", "[TRIAL_INFO]", "CREATIONDATEANDTIME=2020,1,1,0,0,0", "FP1=Left"})
        For Each f In {"Walk01.c3d", "Walk01.x2d", "Walk01.1.c3d", "TA.c3d"}
            File.WriteAllText(Path.Combine(Sess, f), f)
        Next
        AddHandler Answerer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.Modal Then
                        Dialogs.Add(f.GetType().Name)
                        If TypeOf f Is EnterTextDialog Then Ctl(Of TextBox)("TextBox", f).Text = Typed
                        If f.AcceptButton Is Nothing Then f.DialogResult = DialogResult.OK Else f.AcceptButton.PerformClick()
                    End If
                Next
            End Sub
        Answerer.Start()
        ' Each test starts from empty settings: no registered databases, startup database or Fusion folder.
        Directory.CreateDirectory(Path.GetDirectoryName(Settings))
        File.WriteAllText(Settings, "<EclipseGlobalSettings/>")
        Host.Controls.Add(B)
        Host.Show()
        Assert.True(B.OpenDatabaseFile(Sess))
        ' Marks outlive their folder, so trials marked by earlier tests would be listed here too.
        Ctl(Of ToolStripMenuItem)("ClearMarksToolStripMenuItem").PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answerer.Dispose()
        Host.Close()
        If SavedSettings Is Nothing Then File.Delete(Settings) Else File.WriteAllText(Settings, SavedSettings)
    End Sub

    ' One of the Browser's controls or menu items by its designer name, or another hidden member (of owner).
    Private Function Ctl(Of T)(name As String, Optional owner As Object = Nothing) As T
        owner = If(owner, B)
        Dim p = owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        Return CType(If(p IsNot Nothing, p.GetValue(owner), owner.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(owner)), T)
    End Function

    ' The folder the list shows: that of the active node.
    Private Function Folder() As String
        Return Path.GetDirectoryName(B.GetNodePath(B.GetActiveNode()))
    End Function

    ' Handles the events due for a moment, as a person's pace lets the file watcher's news arrive.
    Private Shared Sub Settle()
        Dim until As Date = Now.AddMilliseconds(300)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ' Selects the trial in the list and returns its ID.
    Private Function SelectTrial(name As String) As Integer
        Dim id As Integer = B.GetNodeIDFromPath(Path.Combine(Sess, name))
        B.ActivateNode(id)
        Return id
    End Function

    ' Selects the trial and right-clicks it, which fills the shortcut menu for it (closed again).
    Private Sub RightClickTrial(name As String)
        SelectTrial(name)
        Raise(Ctl(Of ListView)("NodeListView"), "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Ctl(Of ContextMenuStrip)("ShortcutMenu").Close()
    End Sub

    ' Paints the path bar, points the mouse x pixels into the segment of that name and clicks there.
    Private Sub ClickPathBar(segment As String, x As Integer)
        Dim bar = Ctl(Of Button)("PathButton")
        Using bmp As New Bitmap(bar.Width, bar.Height), g = Graphics.FromImage(bmp)
            Raise(bar, "OnPaint", New PaintEventArgs(g, bar.ClientRectangle))
        End Using
        Dim r As Rectangle = Ctl(Of IList)("MyList", bar).Cast(Of Object).Single(Function(i) i.Entry.Name = segment).Rect
        Cursor.Position = bar.PointToScreen(New Point(r.X + x, r.Height \ 2))
        For Each onEvent In {"OnMouseEnter", "OnMouseMove", "OnMouseDown", "OnMouseUp"}
            Raise(bar, onEvent, New MouseEventArgs(MouseButtons.Left, 1, r.X + x, r.Height \ 2, 0))
        Next
    End Sub

    ' Chooses the item of that text in the Browser's menu of databases or folders, as a click does.
    Private Sub ChooseInMenu(text As String)
        Dim menu = Ctl(Of ContextMenuStrip)("SelectEclipseMenu")
        Raise(menu, "OnItemClicked", New ToolStripItemClickedEventArgs(menu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = text)))
        menu.Close()
    End Sub

    ' Types the name into the list's label editor (Mono's edit box) and presses Enter.
    Private Sub TypeLabel(name As String)
        Dim editor = Ctl(Of TextBox)("edit_text_box", Ctl(Of Object)("item_control", Ctl(Of ListView)("NodeListView")))
        editor.Text = name
        Raise(editor, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ' Double-clicks the cell of the trial's row under the column of that name.
    Private Sub DoubleClickCell(trial As String, column As String)
        Dim list = Ctl(Of ListView)("NodeListView")
        Dim row = list.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(1).Text = trial)
        Dim cell = row.SubItems(list.Columns.Cast(Of ColumnHeader).Single(Function(c) c.Text = column).Index).Bounds
        Raise(list, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, cell.X + 5, cell.Y + 5, 0))
    End Sub

    <Fact>
    Public Sub RenamingATrialRenamesAllItsFiles()
        Dim id = SelectTrial("Walk01")
        Dim list = Ctl(Of ListView)("NodeListView")
        Ctl(Of ToolStripMenuItem)("MIRenameNode").PerformClick()
        TypeLabel("Walk10")
        Assert.Equal({"TA.c3d", "Walk10.1.c3d", "Walk10.Trial.enf", "Walk10.c3d", "Walk10.x2d"},
                     Directory.GetFiles(Sess).Select(Function(f) Path.GetFileName(f)).Where(Function(f) Not f.StartsWith("S1.")).OrderBy(Function(f) f, StringComparer.Ordinal))
        Assert.Equal(Path.Combine(Sess, "Walk10"), B.GetNodePath(id))
        Assert.Equal("Walk10", list.SelectedItems(0).SubItems(1).Text)
    End Sub

    <Fact>
    Public Sub RestoreC3DVersionRestoresFromTheVersionItemOnly()
        RightClickTrial("Walk01")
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
        Settle()
        ' Walk01 keeps its other files; TA has none left.
        Assert.NotEqual(0, B.GetNodeIDFromPath(Path.Combine(Sess, "Walk01")))
        Assert.Equal(0, B.GetNodeIDFromPath(Path.Combine(Sess, "TA")))
    End Sub

    <Fact>
    Public Sub FolderUpBackForwardAndThePathBarBrowse()
        ' The path bar reads Gait > Pat > S1: the arrow before S1 lists Pat's folders; choosing S2 opens it.
        Directory.CreateDirectory(Path.Combine(Pat, "S2"))
        ClickPathBar("S1", 3)
        ChooseInMenu("S2")
        Assert.Equal(Path.Combine(Pat, "S2"), Folder())
        Ctl(Of Button)("FolderUpBtn").PerformClick()
        Assert.Equal(Pat, Folder())
        Ctl(Of Button)("GoBackBtn").PerformClick()
        Assert.Equal(Path.Combine(Pat, "S2"), Folder())
        Ctl(Of Button)("GoFwdBtn").PerformClick()
        Assert.Equal(Pat, Folder())
        Assert.False(Ctl(Of Button)("GoFwdBtn").Enabled)
        ' A click on the name Gait opens the database.
        ClickPathBar("Gait", 20)
        Assert.Equal(Db, Folder())
    End Sub

    <Fact>
    Public Sub TheTreeFillsTheBranchOfTheCurrentFolderOnly()
        ' S10's name starts with S1's; each has a subfolder.
        Dim s10 = Path.Combine(Pat, "S10")
        Directory.CreateDirectory(Path.Combine(s10, "Video10"))
        Directory.CreateDirectory(Path.Combine(Sess, "Video1"))
        B.OpenDatabaseFile(s10)
        Raise(Ctl(Of Button)("ShowTreeBtn"), "OnClick", EventArgs.Empty)
        Try
            ' Away and back: the tree is built anew once and updated once.
            B.OpenDatabaseFile(Pat)
            B.OpenDatabaseFile(s10)
            Dim tree = Ctl(Of TreeView)("FolderTreeView")
            ' The tree starts below the database.
            Dim node = Function(nodes As TreeNodeCollection, text As String) nodes.Cast(Of TreeNode).Single(Function(n) n.Text = text)
            Dim children = Function(s As String) node(node(tree.Nodes, "Pat").Nodes, s).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)
            Assert.Equal("S10", tree.SelectedNode.Text)
            Assert.Equal({"Video10"}, children("S10"))
            ' S1 keeps the empty child that only gives it an expander.
            Assert.Equal({""}, children("S1"))
        Finally
            Raise(Ctl(Of Button)("HideTreeBtn"), "OnClick", EventArgs.Empty)
        End Try
    End Sub

    <Fact>
    Public Sub TheEclipseMenuOpensARegisteredDatabase()
        ' Browsing to a database registers it.
        B.OpenDatabaseFile(Db)
        B.OpenDatabaseFile(Sess)
        Ctl(Of Button)("BrowseButton").PerformClick()
        ChooseInMenu("Gait (" & Db & ")")
        Assert.Equal(Db, Folder())
    End Sub

    <Fact>
    Public Sub TheFilterBoxNarrowsTheListAndColumnClicksSortIt()
        Dim list = Ctl(Of ListView)("NodeListView")
        Dim names = Function() list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray()
        Ctl(Of TextBox)("FilterTB").Text = "wA"
        Assert.Equal({"Walk01"}, names())
        Ctl(Of TextBox)("FilterTB").Text = ""
        ' Another column first, so that Name starts ascending; a second click on it reverses.
        For Each column In {3, 1}
            Raise(list, "OnColumnClick", New ColumnClickEventArgs(column))
        Next
        Assert.Equal({"TA", "Walk01"}, names())
        Raise(list, "OnColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal({"Walk01", "TA"}, names())
        ' Opened again, the folder is in its own order: oldest trial first.
        B.OpenDatabaseFile(Sess)
        Assert.Equal({"Walk01", "TA"}, names())
    End Sub

    <Fact>
    Public Sub ToolbarNodesAreNamedByLabelEditAndOpened()
        Dim list = Ctl(Of ListView)("NodeListView")
        B.OpenDatabaseFile(Db)
        Dim made As String = Db
        For Each node In {({"PatientClassificationButton", "Adults", "PATIENT_CLASSIFICATION"}), ({"PatientButton", "Ann", "SUBJECT"}), ({"SessionButton", "Day1", "SESSION"})}
            Settle()
            Ctl(Of Button)(node(0)).PerformClick()
            TypeLabel(node(1))
            made = Path.Combine(made, node(1))
            Assert.Equal(made, Folder())
            Assert.Contains("TYPE=" & node(2), File.ReadAllLines(Directory.GetFiles(made, node(1) & ".*.enf").Single()))
        Next
    End Sub

    <Fact>
    Public Sub DeleteFileSendsTheFileToTheTrash()
        Dim dataHome As String = Path.Combine(Path.GetDirectoryName(Db), "share")
        Dim saved As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", dataHome)
        Try
            RightClickTrial("Walk01")
            Ctl(Of ToolStripMenuItem)("MIDeleteFile").DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Raw camera data(.x2d)").PerformClick()
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", saved)
        End Try
        Assert.Equal({"MessageBoxForm"}, Dialogs)
        Assert.False(File.Exists(Path.Combine(Sess, "Walk01.x2d")))
        Assert.Equal("Walk01.x2d", File.ReadAllText(Path.Combine(dataHome, "Trash", "files", "Walk01.x2d")))
        Assert.Contains("Path=" & Path.Combine(Sess, "Walk01.x2d"), File.ReadAllLines(Path.Combine(dataHome, "Trash", "info", "Walk01.x2d.trashinfo")))
    End Sub

    <Fact>
    Public Sub TheMKeyMarksAndClearMarksClears()
        Dim list = Ctl(Of ListView)("NodeListView")
        Dim id = SelectTrial("Walk01")
        Raise(list, "OnKeyDown", New KeyEventArgs(Keys.M))
        Assert.True(B.IsMarked(id))
        ' A marked trial shows the marked image, ten after its type's.
        Assert.Equal(15, list.SelectedItems(0).ImageIndex)
        RightClickTrial("Walk01")
        Ctl(Of ToolStripMenuItem)("ClearMarksToolStripMenuItem").PerformClick()
        Assert.False(B.IsMarked(B.GetNodeIDFromPath(Path.Combine(Sess, "Walk01"))))
        Assert.All(list.Items.Cast(Of ListViewItem), Sub(i) Assert.InRange(i.ImageIndex, 0, 9))
    End Sub

    <Fact>
    Public Sub ListCellsEditTheTrialsEnf()
        Dim enf As String = Path.Combine(Sess, "Walk01.Trial.enf")
        ' Each double-click moves force plate 1 on to the next strike.
        For Each strike In {"Right", "Auto", "Invalid"}
            DoubleClickCell("Walk01", "ForcePlate")
            Assert.Contains("FP1=" & strike, File.ReadAllLines(enf))
        Next
        Typed = "barefoot"
        DoubleClickCell("Walk01", "Description")
        Assert.Equal({"EnterTextDialog"}, Dialogs)
        Assert.Contains("DESCRIPTION=barefoot", File.ReadAllLines(enf))
    End Sub

    <Fact>
    Public Sub EnterTextDialogProposesTheNextNumberAfterTheTextLastAccepted()
        Dim dlg As New EnterTextDialog
        dlg.Show()
        dlg.TextBox.Text = "Walk09"
        dlg.OK_Button.PerformClick()
        dlg = New EnterTextDialog
        dlg.Show()
        Assert.Equal("Walk10", dlg.TextBox.Text)
        dlg.Close()
    End Sub
End Class
