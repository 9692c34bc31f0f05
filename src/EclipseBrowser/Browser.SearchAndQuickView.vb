' Queries and marks nodes in AsmCurrentNodes by ID, parent, stereotype and path, and drives the
' browser's search and QuickView tabs. The ID lookups scan AsmCurrentNodes in list order and
' return 0 when nothing matches, so list order decides which match wins. StartSearch runs on the
' UI thread, rebuilds the result columns and starts a background thread. That thread runs the
' current scheme over the selected entries and reports back through AddResult, ShowProgress and
' SearchFinished, each of which re-enters itself on the UI thread through Invoke. QuickView is
' built on the first visit to its tab, then lists trials from either the search results or the
' current folder's C3D files.
Imports GlobalUtilities
Imports System.Management
Imports C3DLibrary
Imports System.Security.Principal
Imports System.IO

Partial Public Class Browser
    Inherits System.Windows.Forms.UserControl

#Region "INTERFACE"
    ''' <summary>
    ''' Returns the ID of the first entry whose parent has ParentNodeID and whose stereotype and
    ''' name both match exactly. Entries without a parent never match. bRecursive does not affect
    ''' the scan, so only direct children are compared.
    ''' </summary>
    Public Function FindNodeByName(ParentNodeID As Integer, StereoType As String, Name As String, bRecursive As Boolean) As Integer
        For Each Node As ListViewEntry In AsmCurrentNodes
            If Node.MyParentNode IsNot Nothing AndAlso Node.MyParentNode.MyID = ParentNodeID AndAlso
                    Node.GetStereoType = StereoType AndAlso Node.Name = Name Then
                Return Node.MyID
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Finds the first entry whose ENF path equals ENFPath exactly and passes that entry's ID to
    ''' GetDiscreteData. NodeType plays no part in the match, and Nothing comes back when no path
    ''' matches.
    ''' </summary>
    Public Function GetDiscreteDataFromPath(ENFPath As String, NodeType As String, _
                                            DataType As String, Variable As String)
        For Each Node As ListViewEntry In AsmCurrentNodes
            If Node.GetENFPath = ENFPath Then
                Return GetDiscreteData(Node.MyID, DataType, Variable)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the list forward and returns the first marked entry after the one with NodeID, so
    ''' repeated calls step through marks in list order; NodeID 0 starts from the top. The starting
    ''' entry is skipped even if marked. Example: entries 5, 7 (marked), 9 (marked) give
    ''' FindNextMarked(7) = 9 and FindNextMarked(0) = 7. An absent or negative NodeID gives 0.
    ''' </summary>
    Public Function FindNextMarked(NodeID As Integer) As Integer
        Dim bFoundNode As Boolean = False
        If NodeID = 0 Then
            bFoundNode = True
        End If
        For Each Node As ListViewEntry In AsmCurrentNodes
            If NodeID > 0 AndAlso Node.MyID = NodeID Then
                bFoundNode = True
            ElseIf bFoundNode AndAlso Node.MyIsMarked Then
                Return Node.MyID
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Same scan as FindNextMarked but from the end backwards. With the entries above,
    ''' FindPrevMarked(9) = 7 and FindPrevMarked(0) = 9.
    ''' </summary>
    Public Function FindPrevMarked(NodeID As Integer) As Integer
        Dim bFoundNode As Boolean = False
        If NodeID = 0 Then
            bFoundNode = True
        End If

        For i As Integer = AsmCurrentNodes.Count - 1 To 0 Step -1
            Dim Node As ListViewEntry = AsmCurrentNodes(i)
            If NodeID > 0 AndAlso Node.MyID = NodeID Then
                bFoundNode = True
            ElseIf bFoundNode AndAlso Node.MyIsMarked Then
                Return Node.MyID
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Applies the mark through SetItemMark to the first entry with NodeID and stops; an unknown ID
    ''' changes nothing, and UnmarkNode below behaves the same way.
    ''' </summary>
    Public Sub MarkNode(NodeID As Integer)
        For Each Node As ListViewEntry In AsmCurrentNodes
            If Node.MyID = NodeID Then
                SetItemMark(Node, EMarkNodeMethods.ESet)
                Exit Sub
            End If
        Next
    End Sub

    Public Sub UnmarkNode(NodeID As Integer)
        For Each Node As ListViewEntry In AsmCurrentNodes
            If Node.MyID = NodeID Then
                SetItemMark(Node, EMarkNodeMethods.EClear)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' An unknown ID reads as unmarked rather than raising an error.
    ''' </summary>
    Public Function IsMarked(ByVal NodeID As Integer) As Boolean
        For Each Node As ListViewEntry In AsmCurrentNodes
            If Node.MyID = NodeID Then
                Return Node.MyIsMarked
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first direct child of NodeID with the given stereotype in list order, or 0.
    ''' FindNextSibling can continue from the returned ID.
    ''' </summary>
    Public Function FindFirstChild(ByVal NodeID As Integer, ByVal StereoType As String) As Integer
        For Each Node As ListViewEntry In AsmCurrentNodes
            If Node.MyParentNode IsNot Nothing AndAlso Node.MyParentNode.MyID = NodeID AndAlso Node.GetStereoType = StereoType Then
                Return Node.MyID
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns the next entry after NodeID that has the same stereotype. Parentage is not compared,
    ''' so the result is simply the next same-stereotype entry in list order. Returns 0 when NodeID
    ''' is not found with that stereotype or nothing follows it.
    ''' </summary>
    Public Function FindNextSibling(ByVal NodeID As Integer, ByVal StereoType As String) As Integer
        Dim bFoundNode As Boolean = False
        For Each Node As ListViewEntry In AsmCurrentNodes
            If bFoundNode AndAlso Node.GetStereoType = StereoType Then
                Return Node.MyID
            ElseIf Node.GetStereoType = StereoType AndAlso Node.MyID = NodeID Then
                bFoundNode = True
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Stores the host application name. For the two recognised names it also resets a per-user
    ''' registry value and starts a WMI watcher on it, so a later write to that value raises the
    ''' matching handler. Any other name only sets the global.
    ''' </summary>
    Public Sub SetHostApp(ByVal name As String)
        Globals.AsmHostApplicationName = name
        Dim CurrentUser As WindowsIdentity = WindowsIdentity.GetCurrent
        If name = "Polygon" Then

            My.Computer.Registry.SetValue("HKEY_CURRENT_USER" & "\Software\DorneVo\ProEclipse", "OpenPolygonReport", "")
            ' RegistryValueChangeEvent cannot watch HKEY_CURRENT_USER directly, so the query
            ' targets the same key under HKEY_USERS using the current user's SID. Backslashes are
            ' doubled because WQL string literals use backslash as an escape.
            Dim Query As New WqlEventQuery(String.Format("SELECT * FROM RegistryValueChangeEvent WHERE Hive='HKEY_USERS'" _
                + " AND KeyPath='{0}\\Software\\DorneVo\\ProEclipse' AND ValueName='{1}'", CurrentUser.User.Value, "OpenPolygonReport"))
            Dim Scope As New ManagementScope("\\.\root\default")
            ' The watcher is held in RegistryWatcher so it stays referenced while events arrive.
            ' EventArrived is raised on a WMI thread, not the UI thread.
            RegistryWatcher = New ManagementEventWatcher(Scope, Query)
            AddHandler RegistryWatcher.EventArrived, AddressOf HandlePolygonRegistryEvent
            RegistryWatcher.Start()
        ElseIf name = "NEXUS" Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER" & "\Software\DorneVo\ProEclipse", "OpenNexusTrial", "")
            Dim Query As New WqlEventQuery(String.Format("SELECT * FROM RegistryValueChangeEvent WHERE Hive='HKEY_USERS'" _
                + " AND KeyPath='{0}\\Software\\DorneVo\\ProEclipse' AND ValueName='{1}'", CurrentUser.User.Value, "OpenNexusTrial"))
            Dim Scope As New ManagementScope("\\.\root\default")
            RegistryWatcher = New ManagementEventWatcher(Scope, Query)
            AddHandler RegistryWatcher.EventArrived, AddressOf HandleNexusRegistryEvent
            RegistryWatcher.Start()
        End If
    End Sub

    ''' <summary>
    ''' Shows the scheme editor modally, creating a new dialog on each call.
    ''' </summary>
    Public Sub EditSearchSchemes()
        MySearchDialog = New SearchDialog
        MySearchDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Rejects the call when no scheme is selected. Otherwise it resets the counters and cancel
    ''' flag, rebuilds the result columns, swaps the start button for cancel and hands the work to a
    ''' background thread.
    ''' </summary>
    Public Sub StartSearch()
        If AsmCurrentSearchScheme Is Nothing Then
            MessageBox.Show("Please select a search query", "No query selected", _
                      MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        bIsCancelled = False
        AsmSearchedItemCount = 0
        AsmSearchItemTotal = 0
        Dim vars = AsmCurrentSearchScheme.MySchemeVariables
        SearchResultsList.ClearObjects()
        'remove the old columns:
        SearchResultsList.AllColumns.Clear()
        SearchResultsList.Columns.Clear()
        ' One column per entry of SearchDisplayNodeTypes, followed by one per scheme variable. For
        ' example, 3 display types and 2 variables give 5 columns: indexes 0 to 2 for node types
        ' and 3 to 4 aspect-named Prop0 and Prop1.
        Dim columns(vars.Count + SearchDisplayNodeTypes.Length - 1) As ColumnHeader
        'add the new columns: 
        For i As Integer = 0 To SearchDisplayNodeTypes.Length - 1
            ' The header text is the node type's default type string. SearchResultsList_CellClick
            ' matches the clicked column header against this text to find the ancestor to open.
            columns(i) = New BrightIdeasSoftware.OLVColumn(NodeTypes(SearchDisplayNodeTypes(i)).GetDefaultTypeString, _
                                       SearchDisplayNodeTypes(i).ToString)
            SearchResultsList.AllColumns.Add(columns(i))
        Next
        Dim StartIndex As Integer = SearchDisplayNodeTypes.Length
        For i As Integer = StartIndex To columns.Length - 1
            columns(i) = New BrightIdeasSoftware.OLVColumn(vars(i - StartIndex), "Prop" & (i - StartIndex).ToString)
            SearchResultsList.AllColumns.Add(columns(i))
        Next
        For i As Integer = 0 To (columns.Length - 1)
            ' Splits the list width evenly; with 5 columns and a 500-pixel list, each column gets
            ' 100.
            columns(i).Width = SearchResultsList.Width / columns.Length
        Next

        SearchResultsList.Columns.AddRange(columns)
        SearchProgress.Visible = True
        StartSearchBtn.Visible = False
        CancelBtn.Visible = True

        ' The thread object is not kept, so the UI learns of completion only through
        ' SearchFinished.
        Dim SearchThread = New Threading.Thread(AddressOf SearchThreadFunction)
        SearchThread.Start()
    End Sub

    ''' <summary>
    ''' Runs off the UI thread. Each selected entry is searched twice with the same SearchedItems
    ''' list: first with True and no parent item, then with False and an EclipseItem chain built
    ''' from the entry's ancestors. The shared list carries state from the first pass into the
    ''' second.
    ''' </summary>
    Public Sub SearchThreadFunction()
        Try
            Dim SearchedItems As New List(Of String)
            If SelectedForSearchList.Objects IsNot Nothing Then
                For Each LVE As ListViewEntry In SelectedForSearchList.Objects
                    If Not LVE.Selected Then
                        Continue For
                    End If
                    AsmCurrentSearchScheme.Search(LVE.GetPath(-1, False), SearchedItems, True, Me, Nothing)
                Next
                For Each LVE As ListViewEntry In SelectedForSearchList.Objects
                    If Not LVE.Selected Then
                        Continue For
                    End If
                    AsmCurrentSearchScheme.Search(LVE.GetPath(-1, False), SearchedItems, False, Me, GetParent(LVE.MyParentNode))
                Next
            End If
        Catch ex As Exception
            ' Any error ends both passes; Finally still restores the buttons through
            ' SearchFinished.
            MessageBox.Show(ex.Message)
        Finally
            SearchFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Builds an ancestor chain recursively. Nothing or an unknown node yields Nothing, and a
    ''' database entry ends the chain with no parent. Any other type wraps its path around its own
    ''' parent's chain. Example: a session under a database gives Item(session, parent
    ''' Item(database, Nothing)).
    ''' </summary>
    Private Function GetParent(ByRef lve As ListViewEntry) As EclipseItem
        If lve Is Nothing Then Return Nothing
        If lve.GetNodeType = ENodeTypes.EEclipseDatabase Then
            Return New EclipseItem(lve.GetPath(-1, False), Nothing, New List(Of String))
        ElseIf lve.GetNodeType = ENodeTypes.EUnknownNode Then
            Return Nothing
        Else
            Return New EclipseItem(lve.GetPath(-1, False), GetParent(lve.MyParentNode), New List(Of String))
        End If
    End Function

    ''' <summary>
    ''' Can be called from the worker thread. Off the UI thread it re-invokes itself synchronously,
    ''' and only the UI-thread call touches the controls.
    ''' </summary>
    Public Sub SearchFinished()
        If Me.InvokeRequired Then
            Me.Invoke(New SearchFinishedDelegate(AddressOf SearchFinished))
        Else
            StartSearchBtn.Visible = True
            CancelBtn.Visible = False
            SearchProgress.Visible = False
        End If
    End Sub

    Public Sub ShowProgress()
        If Me.InvokeRequired Then
            Me.Invoke(New ShowProgressDelegate(AddressOf ShowProgress))
        Else
            ' Maximum is assigned before Value because the progress bar rejects a Value above its
            ' Maximum.
            SearchProgress.Maximum = AsmSearchItemTotal
            SearchProgress.Value = AsmSearchedItemCount
        End If
    End Sub

    Public Sub ShowFolder(ByVal folderName As String, ByVal type As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New ShowFolderDelegate(AddressOf ShowFolder), folderName, type)
        End If
    End Sub

    ''' <summary>
    ''' Invoke blocks the worker until the item is added, so results appear in the order the search
    ''' reports them.
    ''' </summary>
    Friend Sub AddResult(ByRef item As EclipseItem)
        If Me.InvokeRequired Then
            Me.Invoke(New AddResultDelegate(AddressOf AddResult), item)
        Else
            SearchResultsList.AddObject(item)
        End If
    End Sub
#End Region
    Private Sub CancelBtn_Click(sender As System.Object, e As System.EventArgs) Handles CancelBtn.Click
        ' Only raises the flag; the buttons stay as they are until SearchFinished runs.
        bIsCancelled = True
    End Sub

    Private Sub StartSearchBtn_Click(sender As System.Object, e As System.EventArgs) Handles StartSearchBtn.Click
        StartSearch()
    End Sub

    Private Sub SchemeDropDown_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SchemeDropDown.SelectedIndexChanged
        UpdateTextBrowser()
    End Sub

    Private Sub LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementEventArgs)
        ' Re-renders the document so the links are rewired. It then places EditValueTB just below
        ' the click point, seeded with the entry's current comparison value. The box is tagged
        ' with the entry so the Enter handler knows what to update.
        SetHTMLDocAndLinks(TextBrowser, AddressOf LinkClicked, ESearchItemFormat.ValueLink)
        Dim link As SearchSchemeEntry = GetClickedSearchItem(sender)
        EditValueTB.Show()
        EditValueTB.Location = New Point(e.ClientMousePosition.X, e.ClientMousePosition.Y + EditValueTB.Height)
        EditValueTB.Tag = link
        EditValueTB.Text = link.ComparisonItem.ToString
        EditValueTB.SelectAll()
        Me.Focus()
        EditValueTB.Focus()
    End Sub

    ''' <summary>
    ''' Makes the selected scheme the current search scheme and records its name in
    ''' LastSearchSchemeUsed. It then re-renders the scheme into TextBrowser with value links wired
    ''' to LinkClicked. With no selection, nothing changes.
    ''' </summary>
    Private Sub UpdateTextBrowser()
        If SchemeDropDown.SelectedIndex >= 0 Then
            AsmCurrentSearchScheme = AsmSearchSchemes.GetScheme(SchemeDropDown.SelectedItem)
            LastSearchSchemeUsed = AsmCurrentSearchScheme.GetName
            SetHTMLDocAndLinks(TextBrowser, AddressOf LinkClicked, ESearchItemFormat.ValueLink)
        End If
    End Sub

    Private Sub EditSearchBtn_Click(sender As System.Object, e As System.EventArgs) Handles EditSearchBtn.Click
        EditSearchSchemes()
        ' The drop-down is refreshed after the modal dialog closes so added or renamed schemes
        ' appear.
        UpdateSearchSchemeDropDown()
    End Sub

    ''' <summary>
    ''' A double-click walks from the row's item up its Parent chain to the ancestor whose type
    ''' string equals the clicked column header, then opens that level. A trial is opened through
    ''' EditFile; a session, patient or classification becomes the current folder. For example,
    ''' double-clicking a trial row's session column navigates to that session's folder.
    ''' </summary>
    Private Sub SearchResultsList_CellClick(sender As System.Object, e As BrightIdeasSoftware.CellClickEventArgs) Handles SearchResultsList.CellClick
        If e.ClickCount = 2 Then
            Dim Item As EclipseItem = CType(e.Model, EclipseItem)
            If Item Is Nothing Then Return
            Dim desiredType As String = e.Column.Text
            While Item IsNot Nothing AndAlso desiredType <> NodeTypes(Item.NodeType).GetDefaultTypeString
                Item = Item.Parent
            End While
            If Item IsNot Nothing Then
                Select Case Item.NodeType
                    Case ENodeTypes.ETrial
                        'try to find the listview entry and edit it.
                        If AsmCurrentFolder <> Item.Folder Then
                            SetCurrentFolder(Item.Folder, True, False)
                        End If
                        ' Entries are matched on name only, within the folder now shown.
                        For Each lvitem As ListViewItem In NodeListView.Items
                            Dim lve As ListViewEntry = CType(lvitem.Tag, ListViewEntry)
                            If lve.Name = Item.Name Then
                                ' The C3D file is opened when one exists.
                                If Item.C3DExists Then
                                    ' Passes the item's FilePath plus the C3D extension when a C3D
                                    ' exists; otherwise the entry's own path is passed.
                                    RaiseEvent EditFile(lve.GetStereoType, lve.MyID, Item.FilePath & ExtensionsList(EFileExtensions.C3D))
                                Else
                                    RaiseEvent EditFile(lve.GetStereoType, lve.MyID, lve.GetPath(-1, False))
                                End If
                            End If
                        Next
                    Case ENodeTypes.ESession, ENodeTypes.EPatient, ENodeTypes.EPatientClassification
                        ' These types are folders, so their path is the parent folder joined with
                        ' the item name. The first tab is selected only when the folder actually
                        ' changes.
                        Dim Dir As String = Path.Combine(Item.Folder, Item.Name)
                        If AsmCurrentFolder <> Dir Then
                            SetCurrentFolder(Dir, True, False)
                            EclipseTabCtrl.SelectedIndex = 0
                        End If
                End Select
            End If
        End If
    End Sub

    Private Sub EditValueTB_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles EditValueTB.KeyPress
        ' Enter commits the edit. The text becomes the tagged entry's comparison item, the
        ' selected scheme is saved, the box hides and TextBrowser is re-rendered to show the new
        ' value. Other keys pass through.
        If CStr(e.KeyChar) = vbCr Then
            Dim SearchSchemeEntry As SearchSchemeEntry = EditValueTB.Tag
            SearchSchemeEntry.SetComparisonItem(EditValueTB.Text)
            AsmSearchSchemes.GetScheme(SchemeDropDown.SelectedItem).Save()
            EditValueTB.Visible = False
            UpdateTextBrowser()
            e.Handled = True
        End If
    End Sub

    Private Sub EditValueTB_Leave(sender As System.Object, e As System.EventArgs) Handles EditValueTB.Leave
        ' Leaving without pressing Enter discards the edit, since nothing is written back here.
        EditValueTB.Visible = False
    End Sub

    Private Sub EclipseTabCtrl_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles EclipseTabCtrl.SelectedIndexChanged
        TipLabel.Visible = False
        ' Opening QuickView initializes it once, then picks the trial source: search results when
        ' any exist, otherwise the current folder. MyStopInitializeQuickView is raised while the
        ' radio buttons are set, so UpdateQuickViewTrialList ignores calls made meanwhile. A
        ' single explicit refresh follows.
        If EclipseTabCtrl.SelectedTab Is EclipseTabCtrl.TabPages("QuickViewPage") Then
            InitializeQuickView()
            MyStopInitializeQuickView = True
            If SearchResultsList.GetItemCount > 0 Then
                CurrentFolderRB.Checked = False
                SearchResultsRB.Enabled = True
                SearchResultsRB.Checked = True
            Else
                SearchResultsRB.Enabled = False
                SearchResultsRB.Checked = False
                CurrentFolderRB.Checked = True
            End If
            MyStopInitializeQuickView = False
            UpdateQuickViewTrialList()
        ElseIf EclipseTabCtrl.SelectedIndex = 1 AndAlso AsmHostApplicationName = "NEXUS" Then
            TipLabel.Text = "Tip: Use SPACE bar to mark trials for Batch Processing"
            TipLabel.Location = New Point(Me.Width - TipLabel.Width, Me.Height - TipLabel.Height)
            TipLabel.Visible = True
            TipLabel.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch and empties the layout first, so no plot from an earlier
    ''' source remains. In search mode, only results with an existing C3D contribute. In folder
    ''' mode, every file in AsmCurrentFolder matching the C3D extension is added.
    ''' </summary>
    Private Sub UpdateQuickViewTrialList()
        If Not MyQuickViewInitialized Then Return
        If MyStopInitializeQuickView Then Return
        QuickViewTrialList.ClearObjects()
        MyLayoutWnd.RemoveAllC3Ds()
        Dim TrialList As New ArrayList
        If SearchResultsRB.Checked Then
            For Each item As EclipseItem In SearchResultsList.Objects
                If item.C3DExists Then
                    TrialList.Add(New C3DFile(item.C3D.FilePath))
                End If
            Next
        Else
            For Each f As FastDirectorySearch.FileData In FastDirectorySearch.FastDirectoryEnumerator.EnumerateFiles(AsmCurrentFolder, "*" & ExtensionsList(EFileExtensions.C3D))
                TrialList.Add(New C3DFile(f.Path))
            Next
        End If

        QuickViewTrialList.AddObjects(TrialList)
    End Sub

    ''' <summary>
    ''' Runs to completion once. MyQuickViewInitialized is set only after every step succeeds, so a
    ''' failure shows a warning and the next tab visit tries again. UpdateQuickViewTrialList returns
    ''' early until then.
    ''' </summary>
    Private Sub InitializeQuickView()
        Try
            If MyQuickViewInitialized Then Return
            MyLayoutWnd = New GraphLayout.GraphLayout
            Me.GraphWPFHost.Child = MyLayoutWnd
            AsmQuickViewSchemes.LoadSchemes(New QuickViewScheme(Utils.DefaultName), False)
            QV_SW.Initialize(AsmQuickViewSchemes, New QuickViewScheme("Default"), Preferences.LastQuickViewSchemeUsed)
            TrialNameColumn.ImageGetter = New BrightIdeasSoftware.ImageGetterDelegate(AddressOf TrialImageGetter)
            MyQuickViewInitialized = True
        Catch ex As Exception
            MessageBox.Show("Failed to initialize QuickView", "QuickView Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub QuickViewTrialList_ItemChecked(sender As System.Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles QuickViewTrialList.ItemChecked
        ' Maps the checked row back to its C3DFile by the row's index in Objects, then adds it to
        ' or removes it from the layout to match the check state.
        Dim cf As C3DFile = QuickViewTrialList.Objects(QuickViewTrialList.Items.IndexOf(e.Item))
        If e.Item.Checked Then
            MyLayoutWnd.AddC3D(cf)
        Else
            MyLayoutWnd.RemoveC3D(cf)
        End If
    End Sub

    Private Sub QV_SW_UpdateGUI(sender As System.Object, e As SchemeWidget.NewSchemeEventArgs) Handles QV_SW.UpdateGUI
        ' The layout is emptied on each scheme change. In edit mode it stays empty; otherwise each
        ' checked trial is re-added so the plots follow the new scheme.
        MyLayoutWnd.RemoveAllC3Ds()
        If QV_SW.IsEditing Then
            MyLayoutWnd.SetEdit(True)
        Else
            MyLayoutWnd.SetEdit(False)
            For i As Integer = 0 To QuickViewTrialList.CheckedObjects.Count - 1
                MyLayoutWnd.AddC3D(QuickViewTrialList.CheckedObjects(i))
            Next
        End If
    End Sub
End Class
