' Keeps the browser's folder view, file list and folder tree in step with file-system events. It
' also builds the database menus for the toolbar, creates hierarchy nodes from the toolbar
' buttons, runs back/forward folder navigation and saves column widths to the database scheme. The
' watcher handlers share MyCurrentUpdatingPath with each other. AsmCurrentFolder and
' AsmCurrentNodes decide whether an event touches what is on screen. A change is applied directly
' to a matching trial entry where possible; otherwise the current nodes or the tree branch are
' refreshed.
Imports System.IO
Imports FastDirectorySearch
Imports C3DLibrary

Partial Public Class Browser
    Inherits UserControl

    Dim WithEvents MyWkspc As Object
    Dim SelectedInputScheme As String = ""
    Dim SelectedVarScheme As String = ""
    Dim SelectedEventScheme As String = ""
    Dim SelectedParamScheme As String = ""
    Dim SelectedExcelSheet As String = ""
    Dim MyWkspcFileName As String
    Dim MyWkspcNameAndPath As String
    Dim MyIsInitialized As Boolean = False
    Dim MyQuickViewInitialized As Boolean = False
    Dim MyStopInitializeQuickView As Boolean = False
    Dim MyControlIsInitialized As Boolean = False
    Dim MenuStrings() As String = {"Open ", "Rename ", "Delete ", "Mark "}
    Dim LastClickedColumn As Integer = 0

    Friend bIsCancelled As Boolean = False

    Dim MyCurrentWorkspaceSelection As String = ""

    ''' <summary>
    ''' MyCurrentUpdatingPath holds the last item created directly in the current folder. While it
    ''' names an existing folder, Created events for paths inside it are ignored. For example, after
    ''' C:\Data\P1 is recorded, creating C:\Data\P1\T1.c3d is skipped.
    ''' </summary>
    Dim MyUpdatingTreeNode As Boolean = False
    Dim MyCurrentUpdatingPath As String = ""

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            ' Hooks KeyDown on the whole control tree as it exists after InitializeComponent.
            ' Controls added later do not get the handler.
            SetKeyDownHandler(Me)
        Catch ex As Exception
            ' A constructor failure is shown to the user instead of being thrown, so the control
            ' is still created, possibly without its key handlers.
            MessageBox.Show("Exception in Browser Constructor: " & ex.Message)
        End Try

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "KeyDown"

    Sub SetKeyDownHandler(parent As Control)
        For Each ctrl As Control In parent.Controls
            ' Only the tab control itself is left unhooked; the recursion below still reaches its
            ' pages and their children.
            If ctrl IsNot EclipseTabCtrl Then
                AddHandler ctrl.KeyDown, AddressOf CommonKeyDownHandler
            End If
            SetKeyDownHandler(ctrl)
        Next
    End Sub

#End Region

#Region "Scan To XML Test Code"

    ''' <summary>
    ''' Walks the tree depth-first: subfolders first, then the .c3d files of this folder. c3dCount
    ''' counts every file enumerated, valid or not. An exception ends the walk from that point and
    ''' is discarded, so the counts cover only the files reached.
    ''' </summary>
    Sub ScanAllC3DFiles(folder As String, ByRef c3dCount As Integer, ByRef invalidList As List(Of String))
        Try
            Dim subFolders As String() = Directory.GetDirectories(folder)
            For Each subFolder As String In subFolders
                ScanAllC3DFiles(subFolder, c3dCount, invalidList)
            Next
            For Each info As FastDirectorySearch.FileData In FastDirectoryEnumerator.EnumerateFiles(folder, "*.c3d")
                Dim c3dFile As New C3DFile(info.Path)
                If Not c3dFile.IsValid Then
                    invalidList.Add(c3dFile.ErrorMessage)
                Else
                    Dim c3dInXML As XElement = c3dFile.SaveAsXML()
                    ' Output files are named from the source file name alone, so files with the
                    ' same name in different folders write to the same .xml path.
                    c3dInXML.Save(Path.Combine("D:\X3D", Path.ChangeExtension(info.Name, ".xml")))
                End If
                c3dCount += 1
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "FileWatcher"

    Private Sub FileWatcher_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileWatcher.Created
        ' Suppresses events for items inside a folder that was just created in the current folder.
        ' A recorded file path never matches Directory.Exists, so it suppresses nothing.
        If Not String.IsNullOrEmpty(MyCurrentUpdatingPath) AndAlso Directory.Exists(MyCurrentUpdatingPath) Then
            If IsInFolder(e.FullPath, MyCurrentUpdatingPath) Then Exit Sub
        End If
        ' Only a path in the current folder is recorded, so an ignored event suppresses nothing
        ' later. Only the folder branch clears it again.
        If Path.GetDirectoryName(e.FullPath) <> AsmCurrentFolder Then
            Exit Sub
        End If
        MyCurrentUpdatingPath = e.FullPath
        System.Threading.Thread.Sleep(10)

        ' An existing file takes the trial/list branch; anything else, such as a new folder, takes
        ' the refresh branch.
        If File.Exists(e.FullPath) Then
            Dim extension As String = Path.GetExtension(e.FullPath)
            ' Array.IndexOf uses ordinary string equality, so the extension must match an entry
            ' exactly, dot included and with the same case; ".C3D" does not match ".c3d".
            If Array.IndexOf(ExtensionsList, extension) < 0 Then Exit Sub
            ' see if file belongs to existing trial: if so, add to trial.
            For Each nodeEntry As ListViewEntry In AsmCurrentNodes
                Dim trial As TrialEntry = TryCast(nodeEntry, TrialEntry)
                If trial IsNot Nothing Then
                    If trial.FileBelongsToTrial(e.FullPath) Then
                        trial.AddExtension(e.FullPath)
                        NodeListView.Invalidate()
                        Exit Sub
                    End If
                End If
            Next
            ' if not, create a new node
            AddFileEntry(e.FullPath, AsmActiveNode)
            ' The list is rebuilt with the filter that FilterTB holds.
            UpdateListView(FilterTB.Text)
        Else
            ' The path is cleared after the refresh, so later events inside that folder are no
            ' longer suppressed.
            UpdateIfNecessary(e.FullPath)
            MyCurrentUpdatingPath = ""
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the current nodes when the item's parent or grandparent is the current folder.
    ''' With C:\Data as the current folder, both C:\Data\P1 and C:\Data\P1\T1.c3d trigger a refresh.
    ''' For a root path the grandparent is Nothing and GetFullPath throws; the Catch then ends the
    ''' method silently.
    ''' </summary>
    Private Sub UpdateIfNecessary(ByRef filename As String)
        Try
            If Path.GetFullPath(Path.GetDirectoryName(filename)) = Path.GetFullPath(AsmCurrentFolder) OrElse _
                Path.GetFullPath(Path.GetDirectoryName(Path.GetDirectoryName(filename))) = Path.GetFullPath(AsmCurrentFolder) Then
                UpdateCurrentNodes(AsmCurrentFolder, True)
            End If
            ' A name without an extension is treated as a folder, and the tree branch of its
            ' parent folder is updated.
            If String.IsNullOrEmpty(Path.GetExtension(filename)) AndAlso Directory.Exists(Path.GetDirectoryName(filename)) Then
                UpdateTreeIfNecessary(Path.GetDirectoryName(filename), FolderTreeView.Nodes)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Searches the tree depth-first for the node whose path string equals folder, with no
    ''' normalisation. Exit Sub returns only from the current level, so callers higher up go on
    ''' scanning their remaining nodes.
    ''' </summary>
    Private Sub UpdateTreeIfNecessary(ByRef folder As String, ByRef nodes As System.Windows.Forms.TreeNodeCollection)
        For Each node As Windows.Forms.TreeNode In nodes
            Dim entry As ListViewEntry = TryCast(node.Tag, ListViewEntry)
            If entry IsNot Nothing AndAlso entry.GetPath(-1, False) = folder Then
                UpdateTreeNode(entry, node.Nodes)
                Exit Sub
            End If
            UpdateTreeIfNecessary(folder, node.Nodes)
        Next
    End Sub

    Private Sub FileWatcher_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileWatcher.Deleted
        RemoveEntryFromCache(e.FullPath)
        ' Climbs one parent at a time for as long as the current folder lies inside the deleted
        ' path, so the view never stays in a removed folder.
        While IsInFolder(AsmCurrentFolder, e.FullPath)
            SetCurrentFolder(Path.GetDirectoryName(AsmCurrentFolder), False, False)
        End While
        ' If the deleted file belonged to a trial, only that extension is dropped, and the tree
        ' and list refresh below is skipped, unless it was the trial's last file.
        For Each nodeEntry As ListViewEntry In AsmCurrentNodes
            Dim trial As TrialEntry = TryCast(nodeEntry, TrialEntry)
            If trial IsNot Nothing Then
                If trial.FileBelongsToTrial(e.FullPath) Then
                    trial.RemoveExtension(e.FullPath)
                    ' A trial that reports EUnknownNode after the removal leaves the loop, and the
                    ' general refresh below runs.
                    If trial.GetNodeType = ENodeTypes.EUnknownNode Then Exit For
                    NodeListView.Invalidate()
                    Exit Sub
                End If
            End If
        Next

        UpdateIfNecessary(e.FullPath)
    End Sub

    Private Sub FileWatcher_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles FileWatcher.Renamed
        ' Only the old path leaves the cache; the new path is handled like a created or deleted
        ' item. No trial-specific handling is done.
        RemoveEntryFromCache(e.OldFullPath)
        UpdateIfNecessary(e.FullPath)
    End Sub

    ''' <summary>
    ''' Matches trials by the file name without its extension. Every trial node with that name gets
    ''' the file's write time and is redrawn.
    ''' </summary>
    Private Sub C3DWatcher_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles C3DWatcher.Changed
        Dim trialName As String = Path.GetFileNameWithoutExtension(e.FullPath)
        For Each nod As ListViewEntry In AsmCurrentNodes
            If nod.GetNodeType() = ENodeTypes.ETrial AndAlso nod.Name = trialName Then
                nod.MyModifiedTime = System.IO.File.GetLastWriteTime(e.FullPath)
                RefreshListViewEntry(nod)
            End If
        Next
    End Sub

#End Region

#Region "Control Functions"

    Function GetBuildNumber() As Short
        Return My.Application.Info.Version.MinorRevision
    End Function

    Sub SetSize(left As Integer, top As Integer, right As Integer, bottom As Integer)
        ' Converts edges to a size: left 10, top 20, right 110, bottom 220 gives a 100 × 200
        ' control at (10, 20).
        Me.SetBounds(left, top, right - left, bottom - top)
    End Sub

    'Menu functions
    Public Sub Search()
        ' Any tab other than index 1 switches to 1, so calling Search repeatedly toggles between
        ' tabs 0 and 1.
        If EclipseTabCtrl.SelectedIndex <> 1 Then       'if on the Browse tab, change to the Search tab
            EclipseTabCtrl.SelectedIndex = 1
        Else
            EclipseTabCtrl.SelectedIndex = 0            '... else if we are on the Search tab, change to the Browse tab
        End If
    End Sub

    Public Sub Archive()
        MessageBox.Show("Archive functionality is currently not implemented.", "Eclipse", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    Public Sub ShowControl()
        If Visible = False Then
            Show()
        End If
    End Sub

    Public Sub ShowAboutBox()
        Dim aboutBox As New AboutBox1
        aboutBox.ShowDialog()
    End Sub

    Public Sub HideControl()
        If Visible = True Then
            Hide()
        End If
    End Sub

    Public Sub ActivateSearch()

    End Sub

    Public Sub ActivateArchive()

    End Sub

#End Region

#Region "NodeListView"

    ''' <summary>
    ''' Column 0 has no layout entry; column i maps to ColumnLayoutArray(i - 1). The Count check
    ''' keeps that index in range: column 3 needs at least 3 entries and uses entry 2. The layout is
    ''' saved only when the width really changed and a current database exists.
    ''' </summary>
    Private Sub NodeListView_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles NodeListView.ColumnWidthChanged
        ' Check to see if we changed any of the column widths: If so, update Column Layout.
        If ColumnLayoutArray.Count >= e.ColumnIndex AndAlso e.ColumnIndex > 0 Then
            Dim newWidth As Integer = NodeListView.Columns(e.ColumnIndex).Width
            If newWidth <> ColumnLayoutArray(e.ColumnIndex - 1).MyWidth Then
                ColumnLayoutArray(e.ColumnIndex - 1).MyWidth = newWidth
                Dim currentDB As EclipseDatabase = GetCurrentDB()
                If currentDB IsNot Nothing Then
                    EclipseDatabase.SaveColumnLayout(currentDB.Scheme)
                End If
            End If
        End If
    End Sub

#End Region

#Region "GO Buttons"

    'GO button for Eclipse directories in toolstrip

    Private Sub SelectEclipseMenuHandler(sender As ContextMenuStrip, e As ToolStripItemClickedEventArgs)
        ' The menu is closed before any dialog or navigation. Items without a database Tag, such
        ' as the fixed text items, give Nothing and fall through to the text cases.
        sender.Close()
        Dim database As EclipseDatabase = DirectCast(e.ClickedItem.Tag, EclipseDatabase)
        If database IsNot Nothing Then
            ' Existence is checked on ENFPath, but navigation goes to database.Folder.
            If Not System.IO.File.Exists(database.ENFPath) Then
                MsgBox("Path not found. Please select another.")
                Exit Sub
            End If

            SetCurrentFolder(database.Folder, True, False)
        Else
            Select Case e.ClickedItem.Text
                Case "Manage Databases..."
                    Dim pDbDlg As New PreferencesGlobalOrLocalDlg(Me)
                    ' see if we want global/local DB
                    pDbDlg.ShowDialog()
                    ' The columns are cleared and the list is rebuilt with an empty filter,
                    ' whatever FilterTB holds.
                    NodeListView.Columns.Clear()
                    UpdateListView("")

                Case "About..."
                    ShowAboutBox()
            End Select
        End If
    End Sub

    Sub CreateNewDatabase()
        Dim newDBDlg As New NewDatabaseDlg()
        If newDBDlg.ShowDialog() = DialogResult.OK Then
            ' The new database node is created under the active node, using the name typed in the
            ' dialog.
            CreateNode(AsmActiveNode.MyID, StereoTypeStrings(ENodeTypes.EEclipseDatabase), newDBDlg.DatabaseNameTextBox.Text, False)
        End If
    End Sub

    Sub OpenDatabase()
        SelectEclipseMenu = New ContextMenuStrip()
        SelectEclipseMenu.Font = Me.Font

        For Each database As EclipseDatabase In RegisteredEclipseDatabases
            Try
                Dim ActionMenuItem As ToolStripMenuItem = New ToolStripMenuItem(database.ToString())
                ActionMenuItem.Tag = database
                ' Only the first registered database can be checked, and only while the current
                ' folder lies within its folder. An item whose construction throws is left out of
                ' the menu.
                If RegisteredEclipseDatabases.IndexOf(database) = 0 AndAlso IsInFolder(AsmCurrentFolder, database.Folder) Then
                    ActionMenuItem.Checked = True
                End If
                SelectEclipseMenu.Items.Add(ActionMenuItem)
            Catch ex As Exception
            End Try
        Next

        SelectEclipseMenu.Show(Me, 0, 0)
        AddHandler SelectEclipseMenu.ItemClicked, AddressOf SelectEclipseMenuHandler
    End Sub

    ''' <summary>
    ''' Walks up from the active node, itself included, to the nearest node of childType, then
    ''' navigates to that node's parent. From a Session under Patient P, childType EPatient finds P
    ''' and navigates to P's parent. If no such node exists, or the match has no parent, nothing
    ''' changes.
    ''' </summary>
    Private Sub SetNewParent(ByRef childType As ENodeTypes)
        Dim nod As ListViewEntry = AsmActiveNode
        While nod IsNot Nothing
            If nod.GetNodeType() = childType Then
                nod = nod.MyParentNode
                If nod Is Nothing Then Exit While
                SetCurrentFolder(nod.GetPath(-1, False), True, False)
                Exit While
            End If
            nod = nod.MyParentNode
        End While
    End Sub


    ''' <summary>
    ''' When the active node is not the expected parent type, navigation first moves to the parent
    ''' of the nearest node of the new type. The node is then created under AsmActiveNode as it
    ''' stands after that move.
    ''' </summary>
    Private Sub HandleClick(ByVal type As ENodeTypes, ByVal parentType As ENodeTypes)
        If AsmActiveNode.GetNodeType() <> parentType Then
            SetNewParent(type)
        End If
        CreateNode(AsmActiveNode.MyID, StereoTypeStrings(type), "", True)
    End Sub

    ''' <summary>
    ''' Each hierarchy button pairs a child type with its expected parent: classification under
    ''' database, patient under classification, session under patient.
    ''' </summary>
    Private Sub PatientClassificationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PatientClassificationButton.Click
        HandleClick(ENodeTypes.EPatientClassification, ENodeTypes.EEclipseDatabase)
    End Sub

    Private Sub PatientButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PatientButton.Click
        HandleClick(ENodeTypes.EPatient, ENodeTypes.EPatientClassification)
    End Sub

    Private Sub SessionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SessionButton.Click
        HandleClick(ENodeTypes.ESession, ENodeTypes.EPatient)
    End Sub

    Private Sub PolygonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PolygonButton.Click
        ' Creates a "REPORT" node directly under the active node, without the parent adjustment
        ' done in HandleClick.
        CreateNode(AsmActiveNode.MyID, "REPORT", "", False)
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        ' The previous menu is disposed before a new one is built. The fixed items and a separator
        ' come first, then one item per registered database. All clicks go to
        ' SelectEclipseMenuHandler, which tells the items apart by Tag and text.
        If SelectEclipseMenu IsNot Nothing Then SelectEclipseMenu.Dispose()
        SelectEclipseMenu = New ContextMenuStrip()
        SelectEclipseMenu.Font = Me.Font

        SelectEclipseMenu.Items.Add("Manage Databases...")
        SelectEclipseMenu.Items.Add("About...")
        SelectEclipseMenu.Items.Add(New ToolStripSeparator())
        For Each database As EclipseDatabase In RegisteredEclipseDatabases
            Try
                Dim subActionMenuItem As ToolStripMenuItem = New ToolStripMenuItem(database.ToString())
                subActionMenuItem.Tag = database
                If RegisteredEclipseDatabases.IndexOf(database) = 0 AndAlso IsInFolder(AsmCurrentFolder, database.Folder) Then
                    subActionMenuItem.Checked = True
                End If
                SelectEclipseMenu.Items.Add(subActionMenuItem)
            Catch ex As Exception
            End Try
        Next

        SelectEclipseMenu.Show(BrowseButton, 0, 0)
        AddHandler SelectEclipseMenu.ItemClicked, AddressOf SelectEclipseMenuHandler
    End Sub

    Private Sub SetGoBackFwdEnabled()
        If AsmGoBackHistory.Count = 0 Then
            GoBackBtn.Enabled = False
        Else
            GoBackBtn.Enabled = True
        End If
        If AsmGoForwardsHistory.Count = 0 Then
            GoFwdBtn.Enabled = False
        Else
            GoFwdBtn.Enabled = True
        End If
    End Sub

    Private Sub GoBackBtn_Click(sender As System.Object, e As System.EventArgs) Handles GoBackBtn.Click
        ' Both history lists keep the most recent entry at index 0. The button is enabled only
        ' when the list is non-empty, so index 0 exists here. The current folder moves to the
        ' front of the forward list.
        Dim folderPath As String = AsmGoBackHistory(0)
        AsmGoBackHistory.RemoveAt(0)
        AsmGoForwardsHistory.Insert(0, AsmCurrentFolder)
        SetCurrentFolder(folderPath, False, False)
        SetGoBackFwdEnabled()
    End Sub

    Private Sub GoFwdBtn_Click(sender As System.Object, e As System.EventArgs) Handles GoFwdBtn.Click
        ' Mirror of GoBackBtn_Click: the forward list's front entry is taken, and the current
        ' folder is pushed to the front of the back list.
        Dim folderPath As String = AsmGoForwardsHistory(0)
        AsmGoForwardsHistory.RemoveAt(0)
        AsmGoBackHistory.Insert(0, AsmCurrentFolder)
        SetCurrentFolder(folderPath, False, False)
        SetGoBackFwdEnabled()
    End Sub

#End Region

#Region "Filter Text Box"
    ''' <summary>
    ''' Acts only when exactly one item is selected and its node type is unknown. It returns True
    ''' only when the user accepts and the node's type is changed and redrawn; every other case
    ''' returns False.
    ''' </summary>
    Private Function CheckForUnknownNode(nodetype As ENodeTypes) As Boolean
        ' Currently, this only works for lists with one element. 
        ' check to see if the node is unknown. If so, give user the chance to change node type.
        If NodeListView.SelectedItems.Count = 1 Then
            Dim nod As ListViewEntry = DirectCast(NodeListView.SelectedItems(0).Tag, ListViewEntry)
            If nod IsNot Nothing AndAlso nod.GetNodeType() = ENodeTypes.EUnknownNode Then
                If MsgBox("Would you like to assign node """ + nod.Name + """ the type """ + Preferences.NodeTypes(nodetype).GetDefaultTypeString() + """?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    nod.SetNodeType(nodetype)
                    RefreshListViewEntry(nod)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Private Sub FilterTB_TextChanged(sender As System.Object, e As System.EventArgs) Handles FilterTB.TextChanged
        ' Every text change rebuilds the list with the full current filter text.
        UpdateListView(FilterTB.Text)
    End Sub
#End Region

End Class
