' Browser is a WinForms user control that lets the user move through registered databases and
' their folders, pick what to search, export search results and drive a quick-view layout window.
' Navigation from the folder tree, the path button segments, their drop-down menus and
' double-clicks in the search-scope list all go through SetCurrentFolder with the target path. The
' search-scope list is rebuilt either from the registered databases or from the current folder's
' subfolders plus the trials shown in NodeListView. Splitter positions and tree visibility are
' written to the registry under REG_KEY. DBTreeView is a TreeView that keeps one window message
' away from its base handler.
Partial Public Class Browser
    Inherits System.Windows.Forms.UserControl

#Region "Registry Keys"
#End Region

#Region "Events"
#End Region

    ''' <summary>
    ''' Rebuilds the quick view whenever the scheme widget raises NewScheme: looks up the scheme for
    ''' the widget's selected item, loads it and generates its variables, then builds the item list
    ''' from the searchable-items XML and passes both to the layout window.
    ''' </summary>
    Private Sub QV_SW_NewScheme(ByVal sender As Object, ByVal e As SchemeWidget.NewSchemeEventArgs) Handles QV_SW.NewScheme
        Dim QuickViewItems As List(Of GraphXML.QuickViewItem)

        ' Holds only the Group children whose TYPE attribute equals "TimeSeries"; the comparison
        ' is case-sensitive, and a group with no TYPE attribute compares as not equal and is left
        ' out.
        Dim TimeSeriesGroups As IEnumerable(Of System.Xml.Linq.XElement)
        ' Only indices 0 and 1 are read, and only for prefixed entries, so a group holding any
        ' prefixed entry needs at least two slash-separated parts in PREFIX.
        Dim Prefixes As String()
        ' Parallel to Prefixes: token prefix 0 goes with name prefix 0 and token prefix 1 with
        ' name prefix 1.
        Dim TokenPrefixes As String()

        ' set current quick view scheme to new scheme
        AsmCurrentQuickViewScheme = AsmQuickViewSchemes.GetScheme(QV_SW.SelectedItem)
        Preferences.LastQuickViewSchemeUsed = AsmCurrentQuickViewScheme.GetName

        ' The order is load, then generate the variables, then hand the scheme's XML root to
        ' MyLayoutWnd.Initialize further down.
        AsmCurrentQuickViewScheme.Load()
        AsmCurrentQuickViewScheme.GenerateVariablesFromXMLFile()
        QuickViewItems = New List(Of GraphXML.QuickViewItem)

        ' get the groups XElements that have the type set to timeseries
        TimeSeriesGroups = SearchableItemsXML.<Group>. _
        Where(Function(p As System.Xml.Linq.XElement) p.@TYPE = "TimeSeries")

        ' for each of the groups
        For Each MyGroup As System.Xml.Linq.XElement In TimeSeriesGroups
            ' split the prefix name into the prefixes without the tokens (i.e. "N1P/C1P")
            Prefixes = MyGroup.@PREFIX.Split(New Char() {"/"c})

            ' split the prefix token name into the prefixes token (i.e. "N100/C100")
            TokenPrefixes = MyGroup.@TOKENPREFIX.Split(New Char() {"/"c})

            ' Choose all C3Ds used in the graph which are prefixed i.e. the ones which are marked prefixed = YES in the XML
            For Each MyC3D As System.Xml.Linq.XElement In MyGroup.Elements
                ' GetBoolean falls back to False, so an entry whose PREFIXED is missing or
                ' unreadable gives one blue item. A prefixed entry gives two items. For example,
                ' with PREFIX "N1P/C1P", TOKENPREFIX "N100/C100", NAME "X" and TOKEN "T", the
                ' items are "N1PX"/"N100T" in red and "C1PX"/"C100T" in green.
                If GlobalUtilities.Utils.GetBoolean(MyC3D.@PREFIXED, False) Then

                    ' COMP is converted with CInt, so every entry needs a COMP that reads as an
                    ' integer. Every item gets a line thickness of 1.
                    QuickViewItems.Add(New GraphXML.QuickViewItem With {.Name = Prefixes(0) & MyC3D.@NAME, _
                                                                  .C3DToken = TokenPrefixes(0) & MyC3D.@TOKEN, _
                                      .Component = CInt(MyC3D.@COMP), _
                                      .LineThickness = 1, _
                                      .Colour = System.Windows.Media.Colors.Red})

                    QuickViewItems.Add(New GraphXML.QuickViewItem With {.Name = Prefixes(1) & MyC3D.@NAME, _
                                                                  .C3DToken = TokenPrefixes(1) & MyC3D.@TOKEN, _
                                                                  .Component = CInt(MyC3D.@COMP), _
                                      .LineThickness = 1, _
                                      .Colour = System.Windows.Media.Colors.Green})
                Else

                    ' An unprefixed entry keeps its NAME and TOKEN unchanged.
                    QuickViewItems.Add(New GraphXML.QuickViewItem With {.Name = MyC3D.@NAME, _
                                                                  .C3DToken = MyC3D.@TOKEN, _
                                                                  .Component = CInt(MyC3D.@COMP), _
                                                                  .LineThickness = 1, _
                                                                  .Colour = System.Windows.Media.Colors.Blue})
                End If
            Next
        Next

        If AsmCurrentQuickViewScheme IsNot Nothing Then

            ' The item list covers every time-series group in the searchable-items XML, whichever
            ' scheme is chosen.
            MyLayoutWnd.Initialize(AsmCurrentQuickViewScheme.GetXMLRoot, QuickViewItems)

        End If

    End Sub

    Private Sub QV_SW_SaveScheme(ByVal sender As Object, ByVal e As System.EventArgs) Handles QV_SW.SaveScheme

    End Sub

#Region "List selection, export buttons and image getters"

    ''' <summary>
    ''' Passes the current selection to the layout window as a typed array. With nothing selected
    ''' the bound is -1, so the array is empty. DirectCast requires every selected object to be a
    ''' C3DFile.
    ''' </summary>
    Private Sub QuickViewTrialList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuickViewTrialList.SelectedIndexChanged

        Dim C3DArray(QuickViewTrialList.SelectedObjects.Count - 1) As C3DLibrary.C3DFile

        For i As Integer = 0 To QuickViewTrialList.SelectedObjects.Count - 1

            C3DArray(i) = DirectCast(QuickViewTrialList.SelectedObjects(i), C3DLibrary.C3DFile)

        Next

        MyLayoutWnd.SelectC3Ds(C3DArray)

    End Sub

    Private Sub NodeListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NodeListView.SelectedIndexChanged

        ' SelectedIndexChanged also fires when items are deselected. The count check makes sure
        ' the event is raised only while something is still selected.
        If NodeListView.SelectedIndices.Count > 0 Then
            RaiseEvent NewSelectedNode()
        End If

    End Sub

    ''' <summary>
    ''' Builds a two-dimensional table with the column headers in row 0 and one row per result below
    ''' it, then sends it to Excel or to ASCII according to ExcelRB.
    ''' </summary>
    Private Sub ExportTableBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportTableBtn.Click

        Dim MyVariant(,) As Object
        Dim i As Integer
        Dim k As Integer

        If SearchResultsList.Items.Count < 1 Then
            MessageBox.Show("No results to export!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' The row bound is Items.Count, not Count - 1, which leaves room for the header row. For
        ' example, 3 results and 4 columns give bounds (3,3): 4 rows by 4 columns.
        ReDim MyVariant(SearchResultsList.Items.Count, SearchResultsList.Columns.Count - 1)

        For i = 0 To SearchResultsList.Columns.Count - 1

            MyVariant(0, i) = SearchResultsList.Columns(i).Text

        Next

        For j As Integer = 0 To SearchResultsList.Items.Count - 1

            For k = 0 To SearchResultsList.Columns.Count - 1
                ' want the path for the first column
                If k = 0 Then

                    ' Column 0 takes the item's own text. The other columns take SubItems(k),
                    ' whose index lines up with the column index.
                    MyVariant(j + 1, k) = SearchResultsList.Items(j).Text

                Else

                    MyVariant(j + 1, k) = SearchResultsList.Items(j).SubItems.Item(k).Text

                End If

            Next

        Next

        If ExcelRB.Checked Then

            ExportExcel.ExportArrayToExcel(MyVariant)

        Else

            ExportExcel.ExportArrayToASCII(MyVariant)

        End If

    End Sub

    ''' <summary>
    ''' Exports a single column of file paths, one row per result, with no header row. The bounds
    ''' are (Count - 1, 0).
    ''' </summary>
    Private Sub ExportPathBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportPathBtn.Click

        Dim MyVariant(,) As Object
        Dim CurrentEclipseItem As EclipseItem

        If SearchResultsList.Items.Count < 1 Then
            MessageBox.Show("No results to export!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ReDim MyVariant(SearchResultsList.Items.Count - 1, 0)

        For j As Integer = 0 To SearchResultsList.Items.Count - 1

            ' Reads the model object at the same position as the list item. This relies on Objects
            ' and Items being in the same order and on every object being an EclipseItem.
            CurrentEclipseItem = DirectCast(SearchResultsList.Objects.Cast(Of Object)().ElementAt(j), EclipseItem)

            MyVariant(j, 0) = CurrentEclipseItem.FilePath

        Next

        If ExcelRB.Checked Then

            ExportExcel.ExportArrayToExcel(MyVariant)

        Else

            ExportExcel.ExportArrayToASCII(MyVariant)

        End If


    End Sub

    ''' <summary>
    ''' Every trial row gets the same image key, whatever its content.
    ''' </summary>
    Private Function TrialImageGetter(ByVal row As Object) As Object

        Return "C3DFileSymbol.bmp"

    End Function

    ''' <summary>
    ''' Returns an image index taken from ENodeTypes. A database row always shows the database
    ''' image, a list entry shows its own node type's image, and anything else falls back to the
    ''' unknown-node image.
    ''' </summary>
    Private Function ImageGetter(ByVal row As Object) As Object

        If TypeOf row Is Preferences.EclipseDatabase Then Return CInt(ENodeTypes.EEclipseDatabase)

        If TypeOf row Is ListViewEntryModule.ListViewEntry Then Return CInt(DirectCast(row, ListViewEntryModule.ListViewEntry).GetNodeType)

        Return CInt(ENodeTypes.EUnknownNode)

    End Function

#End Region

    ''' <summary>
    ''' Refills the search-scope list with entries that start out selected. It is cleared first, so
    ''' the list stays empty when there is no active node. At the root it lists the databases; below
    ''' the root it lists the current folder's subfolders and then the trials shown in NodeListView.
    ''' </summary>
    Private Sub UpdateSelectedDBListBox()

        Dim MyArrayList As ArrayList

        SelectedForSearchList.ClearObjects()

        If AsmActiveNode Is Nothing Then Exit Sub

        MyArrayList = New ArrayList

        ' add all of the databases if it is at the root level
        If AsmActiveNode.GetNodeType = Globals.ENodeTypes.EUnknownNode Then

            For Each MyDB As Preferences.EclipseDatabase In Preferences.RegisteredEclipseDatabases

                ' A registered database whose folder no longer exists is left out. An entry that
                ' throws while being built is skipped, and the loop goes on.
                If IO.Directory.Exists(MyDB.Folder) Then

                    Try
                        Dim MyListViewEntry As New ListViewEntryModule.FolderEntry(MyDB.Folder, False, Nothing)

                        MyListViewEntry.Selected = True

                        MyArrayList.Add(MyListViewEntry)

                    Catch ex As Exception

                    End Try

                End If

            Next

        Else

            ' add all the prefixes to MyArrayList
            Dim ArrayOfDirectory() As String = IO.Directory.GetDirectories(AsmCurrentFolder)

            For Each MyStr As String In ArrayOfDirectory
                Try
                    Dim MyListViewEntry As New ListViewEntryModule.FolderEntry(MyStr, False, AsmActiveNode)

                    MyListViewEntry.Selected = True

                    ' Keeps only subfolders that resolve to a known node type other than a report.
                    If MyListViewEntry.GetNodeType <> Globals.ENodeTypes.EUnknownNode AndAlso
                        MyListViewEntry.GetNodeType <> Globals.ENodeTypes.EReport Then

                        MyArrayList.Add(MyListViewEntry)

                    End If

                Catch ex As Exception

                End Try

            Next


            ' add all the trials to MyArrayList
            For Each MyLVI As ListViewItem In NodeListView.Items

                ' TryCast lets any row whose Tag is not a TrialEntry be passed over instead of
                ' throwing.
                Dim MyListViewEntry As ListViewEntryModule.TrialEntry = TryCast(MyLVI.Tag, ListViewEntryModule.TrialEntry)

                If MyListViewEntry IsNot Nothing Then
                    If MyListViewEntry.GetNodeType = Globals.ENodeTypes.ETrial Then

                        MyListViewEntry.Selected = True

                        MyArrayList.Add(MyListViewEntry)

                    End If
                End If
            Next

        End If

        ' All entries are added in one call, after collecting is finished.
        SelectedForSearchList.AddObjects(MyArrayList)

    End Sub

    ''' <summary>
    ''' Collapses or shows the tree panel and stores the panel's collapsed flag, so the value saved
    ''' under TreeViewVisible is True when the tree is hidden.
    ''' </summary>
    Private Sub SetMainPanelCollapsed(ByVal bCollapsed As Boolean)

        MainViewSplitContainer.Panel1Collapsed = bCollapsed

        My.Computer.Registry.SetValue(REG_KEY, TreeViewVisible, MainViewSplitContainer.Panel1Collapsed)

        ' if the user wants to show the tree, force update of tree
        If Not bCollapsed Then

            ' The tree is refreshed only when it becomes visible.
            UpdateTreeView()

        End If

    End Sub

    ''' <summary>
    ''' Saves the moved container's distance, then sets the main, search and quick-view containers
    ''' to the same SplitX. Each assignment is skipped when that container is already at SplitX.
    ''' </summary>
    Private Sub HandleSplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs)

        If TypeOf sender Is SplitContainer Then

            My.Computer.Registry.SetValue(REG_KEY, SplitterDistance, DirectCast(sender, SplitContainer).SplitterDistance)

            If MainViewSplitContainer.SplitterDistance <> e.SplitX Then MainViewSplitContainer.SplitterDistance = e.SplitX

            If SearchViewSplitContainer.SplitterDistance <> e.SplitX Then SearchViewSplitContainer.SplitterDistance = e.SplitX

            If QuickViewSplitContainer.SplitterDistance <> e.SplitX Then QuickViewSplitContainer.SplitterDistance = e.SplitX

        End If

    End Sub

    ''' <summary>
    ''' Child nodes are filled in just before a node expands, from the node's Tag, which must be a
    ''' ListViewEntry.
    ''' </summary>
    Private Sub FolderTreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles FolderTreeView.BeforeExpand

        Dim MyLVE As ListViewEntryModule.ListViewEntry = DirectCast(e.Node.Tag, ListViewEntryModule.ListViewEntry)

        UpdateTreeNode(MyLVE, e.Node.Nodes)

    End Sub

    Private Sub FolderTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FolderTreeView.AfterSelect

        ' Only selections made by keyboard or mouse navigate; a selection made in code does not.
        If e.Action = TreeViewAction.ByKeyboard OrElse e.Action = TreeViewAction.ByMouse Then

            Dim MyLVE As ListViewEntryModule.ListViewEntry = DirectCast(e.Node.Tag, ListViewEntryModule.ListViewEntry)

            ' Selecting a report node leaves the current folder unchanged.
            If MyLVE.GetNodeType <> Globals.ENodeTypes.EReport Then

                SetCurrentFolder(MyLVE.GetPath(-1, False), True, False)

            End If

        End If

    End Sub

#Region "Implementation of split panel buttons"

    Private Sub ShowTreeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowTreeBtn.Click

        SetMainPanelCollapsed(False)

    End Sub

    Private Sub HideTreeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideTreeBtn.Click

        SetMainPanelCollapsed(True)

    End Sub

    ''' <summary>
    ''' Builds a fresh drop-down under the clicked path segment, disposing the previous menu first.
    ''' For a database segment it lists the registered databases, with each item's Tag holding an
    ''' EclipseDatabase, for SelectEclipseMenuHandler. For any other segment it lists the parent's
    ''' subfolders, with each Tag holding a path string, for NewActiveNodeFromShortcutMenu. Any
    ''' exception is caught inside the method.
    ''' </summary>
    Private Sub PathButton_ArrowClicked(ByRef lve As ListViewEntryModule.ListViewEntry) Handles PathButton.ArrowClicked

        Try

            ' create a context menu so user can decide which eclipse drive they want to switch to
            If SelectEclipseMenu IsNot Nothing Then SelectEclipseMenu.Dispose()
            SelectEclipseMenu = New ContextMenuStrip()

            SelectEclipseMenu.Font = Font

            ' if we are at the top level of the path, then populate the dropdown menu with the eclipse drives
            If lve.GetNodeType = ENodeTypes.EEclipseDatabase Then

                For Each MyDB As Preferences.EclipseDatabase In Preferences.RegisteredEclipseDatabases

                    Try
                        Dim MyToolStripItem As New ToolStripMenuItem(MyDB.ToString)
                        MyToolStripItem.Tag = MyDB
                        MyToolStripItem.Image = NodeSymbols.Images.Item(CInt(ENodeTypes.EEclipseDatabase))
                        SelectEclipseMenu.Items.Add(MyToolStripItem)

                    Catch ex As Exception

                    End Try

                Next

                AddHandler SelectEclipseMenu.ItemClicked, AddressOf SelectEclipseMenuHandler

            Else
                ' show all the folders in the parent node (so user can select any of these as the new active node)
                If lve.MyParentNode IsNot Nothing Then

                    ' When the entry has no parent node, the menu is still shown, just with no
                    ' items.
                    Dim ArrayOfDirectory() As String = IO.Directory.GetDirectories(lve.MyParentNode.GetPath(-1, False))

                    For Each MyStr As String In ArrayOfDirectory

                        Try

                            Dim MyFolderEntry As New ListViewEntryModule.FolderEntry(MyStr, False, lve.MyParentNode)
                            Dim MyToolStripItem As New ToolStripMenuItem(IO.Path.GetFileName(MyStr))
                            MyToolStripItem.Tag = MyStr
                            ' Each folder's image comes from the node type its FolderEntry
                            ' resolves to.
                            MyToolStripItem.Image = NodeSymbols.Images.Item(CInt(MyFolderEntry.GetNodeType))
                            SelectEclipseMenu.Items.Add(MyToolStripItem)

                        Catch ex As Exception

                        End Try

                    Next

                End If

                AddHandler SelectEclipseMenu.ItemClicked, AddressOf NewActiveNodeFromShortcutMenu

            End If

            ' The x position is the clicked segment's position, and y is the button's height, so
            ' the menu opens just below the segment.
            SelectEclipseMenu.Show(PathButton, PathButton.GetItemPosition(lve), PathButton.Height)

            ' CloseMenuHandler runs whenever the menu closes, whether or not an item was clicked.
            AddHandler SelectEclipseMenu.Closed, AddressOf CloseMenuHandler

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The Tag holds the folder path. It is checked again because the folder may have disappeared
    ''' after the menu was built.
    ''' </summary>
    Private Sub NewActiveNodeFromShortcutMenu(ByVal sender As ContextMenuStrip, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        Dim ClickedItem As String = DirectCast(e.ClickedItem.Tag, String)

        If IO.Directory.Exists(ClickedItem) Then

            SetCurrentFolder(ClickedItem, True, False)

        End If

    End Sub

    Private Sub CloseMenuHandler()

        PathButton.ResetArrowButtons()

    End Sub

    Private Sub PathButton_ButtonClicked(ByRef lve As ListViewEntryModule.ListViewEntry) Handles PathButton.ButtonClicked

        SetCurrentFolder(lve.GetPath(-1, False), True, False)

    End Sub

#End Region

    ''' <summary>
    ''' Changing Selected on the model objects does not redraw the list, so RefreshObjects is called
    ''' afterwards to update the check boxes.
    ''' </summary>
    Private Sub CheckNodesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckNodesBtn.Click

        For Each MyLVE As ListViewEntryModule.ListViewEntry In SelectedForSearchList.Objects

            MyLVE.Selected = True

        Next

        SelectedForSearchList.RefreshObjects(SelectedForSearchList.Objects)

    End Sub

    Private Sub UnCheckNodesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnCheckNodesBtn.Click

        For Each MyLVE As ListViewEntryModule.ListViewEntry In SelectedForSearchList.Objects

            MyLVE.Selected = False

        Next

        SelectedForSearchList.RefreshObjects(SelectedForSearchList.Objects)

    End Sub

    ''' <summary>
    ''' Finds the row under the cursor by testing each item's bounds, maps that row's index to its
    ''' model object, and navigates to the first match.
    ''' </summary>
    Private Sub SelectedForSearchList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SelectedForSearchList.MouseDoubleClick

        For i As Integer = 0 To SelectedForSearchList.Items.Count - 1

            If SelectedForSearchList.Items(i).Bounds.Contains(e.X, e.Y) Then

                Dim MyLVE As ListViewEntryModule.ListViewEntry = DirectCast(SelectedForSearchList.Objects.Cast(Of Object)().ElementAt(i), ListViewEntryModule.ListViewEntry)

                SetCurrentFolder(MyLVE.GetPath(-1, False), True, False)

                Return

            End If

        Next

    End Sub

    Private Sub CurrentFolderRB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurrentFolderRB.CheckedChanged

        ' CheckedChanged fires on both the radio button being unchecked and the one being checked.
        ' The guard means the list is refreshed once, by the newly checked button.
        If CurrentFolderRB.Checked Then UpdateQuickViewTrialList()

    End Sub

    Private Sub SearchResultsRB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchResultsRB.CheckedChanged

        If SearchResultsRB.Checked Then UpdateQuickViewTrialList()

    End Sub

    ''' <summary>
    ''' Shared key handler. In the search results, M toggles the mark on each selected trial. In
    ''' NodeListView, M toggles the mark on each selected entry and Enter edits the first selected
    ''' entry. Any key left unhandled is passed on through UnhandledKeyPress.
    ''' </summary>
    Private Sub CommonKeyDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If sender Is SearchResultsList Then

            If e.KeyCode = Keys.M Then

                For Each MyObj As Object In SearchResultsList.SelectedObjects
                    Dim MyFileEntry As EclipseItem = TryCast(MyObj, EclipseItem)

                    If MyFileEntry IsNot Nothing AndAlso MyFileEntry.NodeType = Globals.ENodeTypes.ETrial Then
                        Dim TrialFiles() As String
                        ' Finds the files that share the trial's base name. For example, Name
                        ' "T01" searches the trial's folder for "T01.*".
                        TrialFiles = IO.Directory.GetFiles(IO.Path.GetDirectoryName(MyFileEntry.FilePath), MyFileEntry.Name & ".*")

                        For Each MyStr As String In TrialFiles

                            ' Only the first file with a C3D or ENF extension is toggled, because
                            ' of Exit For. A trial that has both files is therefore toggled once
                            ' rather than twice, which would undo the mark.
                            If IO.Path.GetExtension(MyStr) = ExtensionsList(EFileExtensions.C3D) OrElse
                               IO.Path.GetExtension(MyStr) = ExtensionsList(EFileExtensions.ENF) Then
                                ' create a new listviewentry for this file and add it to the listview

                                Dim MyCreatedNodeEntry As ListViewEntryModule.ListViewEntry = AddFileEntry(MyStr, Nothing)

                                SetItemMark(MyCreatedNodeEntry, EMarkNodeMethods.EToggle)

                                ' Copies the new mark state back onto the search result so the
                                ' result list matches the file entry.
                                MyFileEntry.Marked = MyCreatedNodeEntry.MyIsMarked

                                Exit For

                            End If

                        Next

                    End If

                Next

                ' M is consumed in the results list even when no trial is selected.
                e.Handled = True
                e.SuppressKeyPress = True

            End If

        ElseIf sender Is NodeListView Then

            Select Case e.KeyCode
                Case Keys.M

                    For Each MyLVI As ListViewItem In NodeListView.SelectedItems

                        SetItemMark(DirectCast(MyLVI.Tag, ListViewEntryModule.ListViewEntry), EMarkNodeMethods.EToggle)

                        ' Handled is set inside the loop, so pressing M with nothing selected in
                        ' NodeListView is passed on as unhandled.
                        e.Handled = True

                    Next

                Case Keys.Enter

                    If NodeListView.SelectedItems.Count > 0 Then

                        NodeEdit(DirectCast(NodeListView.SelectedItems(0).Tag, ListViewEntryModule.ListViewEntry))

                        e.Handled = True

                    End If

            End Select

        End If

        If e.Handled = False Then

            RaiseEvent UnhandledKeyPress(e.KeyCode)

        End If

    End Sub

    Friend Delegate Sub AddResultDelegate(ByRef item As EclipseItem)
    Public Delegate Sub CreatingNodeEventHandler(ByVal Stereotype As String)
    Public Delegate Sub DatabaseChangedEventHandler()
    Public Delegate Sub DatabaseChangingEventHandler()

    ''' <summary>
    ''' Tells SetItemMark whether to set, clear or invert a mark; the handlers here only use
    ''' EToggle.
    ''' </summary>
    Public Enum EMarkNodeMethods As Integer
        ESet = 0
        EClear = 1
        EToggle = 2
    End Enum

    Public Enum EShortcutMenuTypes As Integer
        EMenuOpen = 0
        EMenuRename = 1
        EMenuDelete = 2
        EMenuMark = 3
    End Enum

    Public Delegate Sub EditDataEventHandler(ByVal NodeID As Integer, ByVal DataType As String, ByVal DataSet As String, ByVal Variable As String)
    Public Delegate Sub EditFileEventHandler(ByVal Stereotype As String, ByVal NodeID As Integer, ByVal Filepath As String)
    Public Delegate Sub EditNodeEventHandler(ByVal Stereotype As String, ByVal NodeID As Integer)
    Public Delegate Sub NewActiveNodeEventHandler(ByVal NodeID As Integer, ByVal StereoType As String, ByVal NodePath As String)
    Public Delegate Sub NewSelectedNodeEventHandler()
    ''' <summary>
    ''' The signature matches a WMI EventArrived handler from System.Management.
    ''' </summary>
    Public Delegate Sub NexusRegistryEventHandler(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs)
    Public Delegate Sub NodeCreatedEventHandler(ByVal Stereotype As String, ByVal NodeID As Integer)
    Public Delegate Sub PolygonRegistryEventHandler(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs)
    Private Delegate Sub RaiseNewActiveNodeDelegate()
    Public Delegate Sub SearchFinishedDelegate()
    Public Delegate Sub ShowFolderDelegate(ByVal folderName As String, ByVal type As Integer)
    Public Delegate Sub ShowProgressDelegate()
    Public Delegate Sub UnhandledKeyPressEventHandler(ByVal KeyCode As Integer)

End Class

''' <summary>
''' A TreeView that handles one window message itself instead of passing it to its base.
''' </summary>
Public Class DBTreeView
    Inherits System.Windows.Forms.TreeView

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Message &H14 is answered with a zero result and never reaches the base TreeView; every
        ' other message goes to the base WndProc.
        If m.Msg = &H14 Then

            m.Result = IntPtr.Zero

        Else

            MyBase.WndProc(m)

        End If

    End Sub

End Class
