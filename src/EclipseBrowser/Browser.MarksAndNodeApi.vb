' Handles the node list's fixed-value dropdown, marking, context-menu actions and column sorting,
' and exposes a public API that callers use to create, look up, query and edit nodes by integer ID
' or ENF path. Nearly every lookup walks AsmCurrentNodes in order and compares MyID or GetENFPath,
' so only nodes loaded for the current folder can be found. Edits are written into a
' ListViewEntry's ENF data, persisted with SaveENF, and then shown again through UpdateListView or
' RefreshListViewEntry. An ID of 0 means "no node" both as input and as a not-found result. Sort
' settings are shared fields set through the ListViewEntry type name before AsmCurrentNodes.Sort
' is called.
Imports System.IO
Imports FastDirectorySearch

Partial Public Class Browser
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The dropdown's Tag carries the FixedValueDropDownUtilityClass naming the subitem, entry and
    ''' column being edited. It is reset to Nothing on both exit paths, so a later selection change
    ''' without a freshly set Tag is ignored.
    ''' </summary>
    Private Sub FixedStringDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixedStringDropDown.SelectedIndexChanged
        'set value of fixed string and close dropdown
        FixedStringDropDown.Visible = False
        Dim ColUtility As Preferences.FixedValueDropDownUtilityClass = FixedStringDropDown.Tag
        ' A negative SelectedIndex means no item is chosen, so the edit is dropped without
        ' touching any data.
        If ColUtility Is Nothing OrElse FixedStringDropDown.SelectedIndex < 0 Then
            FixedStringDropDown.Tag = Nothing
            Exit Sub
        End If
        Dim NewItem As String = CStr(FixedStringDropDown.SelectedItem)
        ' The subitem's Tag holds the StringENFEntry behind the cell. The new value goes into that
        ' entry first, then into the visible text, and is then saved to the entry's ENF file.
        Dim StringData As Globals.StringENFEntry = ColUtility.MySubItem.Tag
        StringData.MyString = NewItem
        ColUtility.MySubItem.Text = NewItem
        ColUtility.MyListViewEntry.SaveENF()

        'if this column has mutually exclusive items within a session -> deselect all other trials with this item
        If ColUtility.MyColumn.MyValuesAreMutuallyExclusiveInSession Then
            ' Only entries currently in AsmCurrentNodes are checked, and the entry just edited is
            ' skipped so it keeps the new value.
            For Each lve As ListViewEntry In AsmCurrentNodes
                If lve Is ColUtility.MyListViewEntry Then Continue For
                ' Only the listed string column types are cleared on other entries. The empty Case
                ' branches fall through to the value check below, and any other column type skips
                ' to the next entry.
                Select Case ColUtility.MyColumn.Type
                    Case EColumnType.Description
                    Case EColumnType.Notes
                    Case EColumnType.Type
                    Case EColumnType.Classification
                    Case EColumnType.Gender
                    Case EColumnType.Side
                    Case EColumnType.Diagnosis
                    Case EColumnType.Injury
                    Case EColumnType.Pathology
                    Case EColumnType.Activity
                    Case Else
                        Continue For
                End Select
                ' Example: trial A is set to "Left" in a mutually exclusive column while trial B
                ' already holds "Left". B's value becomes empty and B is saved, so A is left as
                ' the only loaded entry holding "Left".
                If lve.MyENFStrings(ColUtility.MyColumn.Type).MyString = NewItem Then
                    lve.MyENFStrings(ColUtility.MyColumn.Type).MyString = ""
                    lve.SaveENF()
                End If
            Next
            ' The view is redrawn once, after all other entries have been cleared.
            UpdateListView("")
        End If

        FixedStringDropDown.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Hides the dropdown when the user closes it without choosing a different item, because
    ''' SelectedIndexChanged does not fire in that case.
    ''' </summary>
    Private Sub FixedStringDropDown_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles FixedStringDropDown.DropDownClosed
        FixedStringDropDown.Visible = False
    End Sub

    ''' <summary>
    ''' Recursively walks the folder of parentLve on disk. Each file that AddFileEntry turns into a
    ''' trial entry is marked and set to show its path. Each subdirectory is then wrapped in a
    ''' FolderEntry and visited the same way.
    ''' </summary>
    Private Sub MarkSubNodes(ByRef parentLve As ListViewEntry)

        'mark all children
        For Each fdinfo As FileData In FastDirectoryEnumerator.EnumerateFiles(parentLve.GetPath(-1, False))
            ' AddFileEntry can return Nothing, and entries that are not trials are left unmarked.
            Dim lve As ListViewEntry = AddFileEntry(fdinfo.Path, parentLve)
            If Not lve Is Nothing AndAlso lve.GetNodeType = ENodeTypes.ETrial Then
                lve.MyIsMarked = True
                lve.MyShowPath = True
            End If
        Next

        For Each sPath As String In Directory.GetDirectories(parentLve.GetPath(-1, False))
            ' A subdirectory that cannot be wrapped or enumerated is skipped silently, so one bad
            ' folder does not stop the rest of the walk.
            Try
                Dim lve As New FolderEntry(sPath, False, parentLve)
                MarkSubNodes(lve)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' For a trial, applies the requested method and swaps the icon of its row. For any other node
    ''' type, the method is ignored: every trial below it is marked, and the current nodes are
    ''' rebuilt.
    ''' </summary>
    Private Sub SetItemMark(ByRef lve As ListViewEntry, ByVal method As EMarkNodeMethods)

        'does nothing if not a trial
        If lve.GetNodeType <> ENodeTypes.ETrial Then

            'mark all children
            MarkSubNodes(lve)
            ' Rebuilds the current nodes from AsmCurrentFolder after the recursive marking has
            ' finished.
            UpdateCurrentNodes(AsmCurrentFolder, True)
        Else
            Select Case method
                Case EMarkNodeMethods.ESet
                    lve.MyIsMarked = True
                Case EMarkNodeMethods.EClear
                    lve.MyIsMarked = False
                Case EMarkNodeMethods.EToggle
                    lve.MyIsMarked = Not lve.MyIsMarked
            End Select

            For Each item As ListViewItem In NodeListView.Items
                If item.Tag Is lve Then
                    If lve.MyIsMarked Then
                        ' The marked icon of a node type sits 10 places after its unmarked icon.
                        ' For example, node type 3 shows image 3 when unmarked and image 13 when
                        ' marked.
                        item.ImageIndex = lve.GetNodeType + 10
                    Else
                        item.ImageIndex = lve.GetNodeType
                    End If
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Each selected row is toggled on its own, so a mixed selection swaps every row's state. A
    ''' selected folder marks its whole subtree instead of toggling.
    ''' </summary>
    Private Sub MarkToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MarkToolStripMenuItem.Click

        'toggle the mark of each selected node
        For Each item As ListViewItem In NodeListView.SelectedItems
            SetItemMark(CType(item.Tag, ListViewEntry), EMarkNodeMethods.EToggle)
        Next
    End Sub

    ''' <summary>
    ''' Clears marks only on the loaded entries, then rebuilds the view so the icons return to their
    ''' unmarked form.
    ''' </summary>
    Private Sub ClearMarksToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearMarksToolStripMenuItem.Click
        For Each lve As ListViewEntry In AsmCurrentNodes
            lve.MyIsMarked = False
        Next
        UpdateCurrentNodes(AsmCurrentFolder, True)
    End Sub

    Private Sub MIOpenNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIOpenNode.Click
        ' Needs at least one selected row; only the first selected row is opened.
        NodeEdit(CType(NodeListView.SelectedItems(0).Tag, ListViewEntry))
    End Sub

    Private Sub MIRenameNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRenameNode.Click
        'open node for edit
        NodeListView.LabelEdit = True
        ' The name is moved from subitem 1 into the item's own text, because the built-in label
        ' editor edits only that text.
        Dim item As ListViewItem = NodeListView.SelectedItems(0)
        item.Text = item.SubItems(1).Text
        item.SubItems(1).Text = ""
        item.BeginEdit()
    End Sub


    Private Sub MIDeleteNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIDeleteNode.Click
        ' Builds one line per selected node, showing its type string and name, so the user can
        ' confirm the exact set that will be deleted.
        Dim MsgString As String = "WARNING! This will delete the following nodes:" & vbCr
        For Each item As ListViewItem In NodeListView.SelectedItems
            MsgString &= DirectCast(item.Tag, ListViewEntry).GetNodeTypeString & ": " & DirectCast(item.Tag, ListViewEntry).Name & vbCr
        Next
        MsgString &= vbCr & "Continue?"
        If MsgBox(MsgString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Each confirmed node is deleted through its own Delete method before its row is
            ' removed from the list.
            For Each item As ListViewItem In NodeListView.SelectedItems
                'delete dir
                DirectCast(item.Tag, ListViewEntry).Delete()
                'remove ListViewItem
                NodeListView.Items.Remove(item)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Searches the loaded entries by MyID. Returns Nothing when the ID is not loaded, which
    ''' includes ID 0.
    ''' </summary>
    Private Function GetListViewEntryFromID(ByVal ID As Integer) As ListViewEntry
        For Each lveItem As ListViewEntry In AsmCurrentNodes
            If lveItem.MyID = ID Then
                Return lveItem
            End If
        Next
        Return Nothing
    End Function

    'overrides default column-sort
    Private Sub NodeListView_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles NodeListView.ColumnClick
        ' FPColumnCount is the 1-based ordinal of the force plate column being visited. Several
        ' columns can share EColumnType.ForcePlate, and SortByFPColumn uses this ordinal to tell
        ' them apart.
        Dim FPColumnCount As Integer = 1

        ' List column e.Column maps to ColumnLayoutArray(e.Column - 1); for example, clicking
        ' column 3 reads ColumnLayoutArray(2). Clicking column 0 matches no loop pass, so nothing
        ' changes.
        Dim DefaultColumnCount As Integer = 1
        'update pref.SortBy
        For i As Integer = DefaultColumnCount To ColumnLayoutArray.Count
            If i = e.Column Then
                'if the column we want to sort on is a force plate, sort by force plate
                If ColumnLayoutArray(i - 1).Type = EColumnType.ForcePlate Then
                    ' A plate column counts as the current sort column only when both SortBy and
                    ' the plate ordinal match. Example: with plates at layout positions 2 and 4,
                    ' clicking the second plate while sorted by the first gives 2 against 1, so
                    ' the sort switches to that plate in ascending order.
                    If ListViewEntry.SortBy = EColumnType.ForcePlate AndAlso FPColumnCount = ListViewEntry.SortByFPColumn Then

                        ' same column, toggle direction
                        ListViewEntry.bSortAscending = Not ListViewEntry.bSortAscending
                    Else
                        ' new column, reset direction
                        ListViewEntry.SortBy = EColumnType.ForcePlate
                        ListViewEntry.bSortAscending = True
                        ListViewEntry.SortByFPColumn = FPColumnCount
                    End If
                Else
                    ' regular column
                    If ListViewEntry.SortBy = ColumnLayoutArray(i - 1).Type Then

                        ' same column, toggle direction
                        ListViewEntry.bSortAscending = Not ListViewEntry.bSortAscending
                    Else
                        ' new column, reset direction
                        ListViewEntry.SortBy = ColumnLayoutArray(i - 1).Type
                        ListViewEntry.bSortAscending = True
                    End If
                End If

                ' Clears the default-sort flag so that the chosen column and direction are used by
                ' the sort below.
                ListViewEntry.bSortByDefault = False

                ' sort the list            
                Try
                    ' If sorting by the chosen column throws, the list is sorted again with
                    ' bSortByDefault set, so it still ends up ordered.
                    AsmCurrentNodes.Sort()
                Catch ex As Exception
                    ListViewEntry.bSortByDefault = True
                    AsmCurrentNodes.Sort()
                End Try

                'repopulate nodes to view changes
                LastClickedColumn = e.Column
                UpdateListView("")

                Exit For
            End If
            ' The plate ordinal is raised only after the clicked-column check, so the first plate
            ' column is compared using 1, the second using 2, and so on.
            If ColumnLayoutArray(i - 1).Type = EColumnType.ForcePlate Then
                FPColumnCount += 1
            End If
        Next

    End Sub

    ''API

    Public Function CreateNode(ByVal NodeID As Integer, ByVal Stereotype As String, ByVal Name As String, ByVal bMakeActive As Boolean) As Integer
        ' Returns the new node's ID, or 0 when no ID is available. For patient, classification,
        ' session and report types CreateNodePrivate returns 0 even when a folder is made, so
        ' those are never activated here.
        Dim newID As Integer = CreateNodePrivate(NodeID, Stereotype, Name)
        If newID > 0 AndAlso bMakeActive Then ActivateNode(newID)
        Return newID
    End Function

    ''' <summary>
    ''' New nodes are placed under AsmCurrentFolder. The entry found for NodeID is only passed to
    ''' AddFolderEntry or AddFileEntry as the anchor, and it is Nothing when the ID is not loaded.
    ''' </summary>
    Private Function CreateNodePrivate(ByVal NodeID As Integer, ByVal Stereotype As String, ByVal Name As String) As Integer

        'based on the node, create node of type Type with name 'Name' in the same directory

        Dim NodeType As ENodeTypes = GetTypeFromStereotype(Stereotype)
        Dim anchorNode As ListViewEntry = GetListViewEntryFromID(NodeID)

        Select Case NodeType
            Case ENodeTypes.EEclipseDatabase
                ' get new Eclipse Database Path
                Try
                    ' A database is a directory named Name under the current folder, holding an
                    ' empty ENF file with the same base name. For example, Name "Gait" gives
                    ' folder Gait containing the file Gait plus the ENF extension.
                    Name = Path.Combine(AsmCurrentFolder, Name)

                    ' check if database already exists
                    If Directory.Exists(Name) Then
                        MsgBox("Name already in use!")
                        Return 0
                    End If

                    ' create sub dir
                    Directory.CreateDirectory(Name)

                    ' create db file
                    Dim filename = Path.Combine(Name, Path.GetFileName(Name) + ExtensionsList(EFileExtensions.ENF))
                    Dim sw As StreamWriter = File.CreateText(filename)
                    sw.Close()

                    ' add folder entry
                    Dim newlve As ListViewEntry = AddFolderEntry(Name, True, anchorNode)
                    AsmCurrentNodes.Sort()
                    UpdateListView("")

                    ' add to the list of known databases
                    RegisteredEclipseDatabases.Add(New EclipseDatabase(filename))
                    SaveGlobalSettings()
                    Return newlve.MyID
                Catch ex As Exception
                    Return 0
                End Try
            Case ENodeTypes.EPatientClassification, ENodeTypes.EPatient, ENodeTypes.ESession, ENodeTypes.EReport
                ' Without a name, no folder is created here. Instead, a row is added with the
                ' first free "New <type> N" name and label editing starts. For example, if "New
                ' <type> 1" already exists on disk, "New <type> 2" is offered.
                If Name Is Nothing OrElse Name.Length < 1 Then

                    'create new listview item and begin edit
                    Dim Counter As Integer = 1
                    Dim NewName As String = "New " & NodeTypes(NodeType).GetDefaultTypeString & " " & Counter.ToString
                    While System.IO.Directory.Exists(Path.Combine(AsmCurrentFolder, NewName))
                        Counter += 1
                        NewName = "New " & NodeTypes(NodeType).GetDefaultTypeString & " " & Counter.ToString
                    End While
                    Dim item As ListViewItem = NodeListView.Items.Add(NewName)
                    item.ImageIndex = NodeType
                    NodeListView.LabelEdit = True
                    item.BeginEdit()
                Else
                    'create given node
                    CreateFolderNode(Path.Combine(AsmCurrentFolder, Name), NodeType)
                End If
            ' The trial file is named from the current folder, Name, a dot, the trial default type
            ' string and the ENF extension. File.CreateText replaces any existing file at that
            ' path with an empty one.
            Case ENodeTypes.ETrial

                'create file
                Dim NewPath As String = AsmCurrentFolder & Path.DirectorySeparatorChar & Name & "." & NodeTypes(ENodeTypes.ETrial).GetDefaultTypeString & ExtensionsList(EFileExtensions.ENF)
                Dim fs As StreamWriter = System.IO.File.CreateText(NewPath)
                fs.Close()

                'add file entry
                Dim newlve As ListViewEntry = AddFileEntry(NewPath, anchorNode)
                AsmCurrentNodes.Sort()
                UpdateListView("")

                Return newlve.MyID
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Saves the entry before returning its ENF path, so a caller that reads the file sees pending
    ''' edits. Returns an empty string for an unknown ID.
    ''' </summary>
    Public Function GetENFNodePath(ByVal NodeID As Integer) As String
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.MyID = NodeID Then
                lve.SaveENF()
                Return lve.GetENFPath
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Stops at the first entry with a matching ID; an unknown ID gives an empty string.
    ''' </summary>
    Public Function GetNodePath(ByVal NodeID As Integer) As String
        Dim Result As String = ""
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.MyID = NodeID Then
                Result = lve.GetPath(-1, True)
                Exit For
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Returns the stereotype string rather than the display string, or an empty string when the ID
    ''' is not loaded.
    ''' </summary>
    Public Function GetNodeType(ByVal NodeID As Integer) As String
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.MyID = NodeID Then
                Return lve.GetStereoType
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Opens only a path that exists as a directory. Any exception raised by SetCurrentFolder is
    ''' reported as False.
    ''' </summary>
    Public Function OpenDatabaseFile(ByVal DatabasePath As String) As Boolean
        Try
            If Not Directory.Exists(DatabasePath) Then Return False
            SetCurrentFolder(DatabasePath, False, True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A path that is not ENF is compared with each entry's path. An ENF path is compared with each
    ''' entry's ENF path; if it is not loaded but exists on disk under a loaded database entry, that
    ''' file's folder is opened and searched again.
    ''' </summary>
    Public Function GetNodeIDFromPath(ByVal FullPath As String) As Integer
        ' The extension is lowered before comparing, so the ENF entry of ExtensionsList has to be
        ' lowercase to match.
        If Path.GetExtension(FullPath).ToLower <> ExtensionsList(EFileExtensions.ENF) Then
            For Each lve As ListViewEntry In AsmCurrentNodes
                If lve.GetPath(-1, False) = FullPath Then
                    Return lve.MyID
                End If
            Next
        Else
            For Each lve As ListViewEntry In AsmCurrentNodes
                If lve.GetENFPath = FullPath Then
                    Return lve.MyID
                End If
            Next
            If System.IO.File.Exists(FullPath) Then
                'try to open eclipse database
                For Each lve As ListViewEntry In AsmCurrentNodes
                    If lve.GetNodeType = ENodeTypes.EEclipseDatabase Then
                        ' The database prefix check ignores case, while the exact path matches
                        ' elsewhere in this method compare case-sensitively.
                        If FullPath.Length >= lve.GetPath(-1, False).Length AndAlso FullPath.Substring(0, lve.GetPath(-1, False).Length).ToLower = lve.GetPath(-1, False).ToLower Then
                            ' The file's own folder becomes current, and its entries are then
                            ' searched for an exact ENF path match.
                            SetCurrentFolder(System.IO.Path.GetDirectoryName(FullPath), False, False)
                            For Each lve2 As ListViewEntry In AsmCurrentNodes
                                If lve2.GetENFPath = FullPath Then
                                    Return lve2.MyID
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
        'return 0 if path not found
        Return 0
    End Function


    ''' <summary>
    ''' Looks up the stereotype's position in StereoTypeStrings and reads NodeTypes at that same
    ''' index, so the two must line up. Returns an empty string for an unknown stereotype.
    ''' </summary>
    Public Function GetDisplayName(ByVal Stereotype As String) As String
        'return string
        Dim typeIndex As Integer = Array.IndexOf(StereoTypeStrings, Stereotype)
        If typeIndex >= 0 Then Return NodeTypes(typeIndex).GetDefaultTypeString
        Return ""
    End Function

    Public Function GetSelectedNode() As Integer
        ' Returns 0 when nothing is selected or when the first selected row carries no entry in
        ' its Tag.
        If NodeListView.SelectedItems.Count > 0 AndAlso NodeListView.SelectedItems(0).Tag IsNot Nothing Then
            Return DirectCast(NodeListView.SelectedItems(0).Tag, ListViewEntry).MyID
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Finds the entry by exact ENF path. When NodeType names another stereotype, the data comes
    ''' from the nearest ancestor of that type instead of the entry itself.
    ''' </summary>
    Public Function EnumDiscreteDataFromPath(ByVal ENFPath As String, ByVal NodeType As String, ByVal DataType As String, ByVal Variable As String) As Object
        For Each Lve As ListViewEntry In AsmCurrentNodes
            If Lve.GetENFPath = ENFPath Then
                ' If no ancestor has that stereotype, GetParentNodeOfType gives 0, and
                ' EnumDiscreteData then finds no entry and returns Nothing.
                If NodeType IsNot Nothing AndAlso NodeType <> Lve.GetStereoType Then
                    'if looking for a parent node of a different type from this one, enum data for parent/node type
                    Return EnumDiscreteData(GetParentNodeOfType(Lve.MyID, NodeType), DataType, Variable)
                Else
                    'otherwise, enum data for this node
                    Return EnumDiscreteData(Lve.MyID, DataType, Variable)
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' An empty DataType and a Nothing DataType both reach EnumENFEntries as Nothing. An unknown ID
    ''' returns Nothing.
    ''' </summary>
    Public Function EnumDiscreteData(ByVal NodeID As Integer, ByVal DataType As String, ByVal Variable As String) As Object
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.MyID = NodeID Then
                If DataType Is Nothing OrElse DataType = "" Then
                    Return lve.EnumENFEntries(Nothing)
                Else
                    Return lve.EnumENFEntries(DataType)
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' bStereoType chooses between the stereotype and the type string. Returns Nothing when the ENF
    ''' path is not loaded.
    ''' </summary>
    Public Function GetTypeFromPath(ByVal ENFPath As String, ByVal bStereoType As Boolean) As String
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.GetENFPath = ENFPath Then
                If bStereoType Then
                    Return lve.GetStereoType
                Else
                    Return lve.GetNodeTypeString
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing both when the path is not loaded and when the matching node has no parent.
    ''' </summary>
    Public Function GetParentNodeENFPath(ByVal ENFPath As String) As String
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.GetENFPath = ENFPath Then
                If lve.MyParentNode IsNot Nothing Then Return lve.MyParentNode.GetENFPath
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' With a known ID, the matching row is selected and every other row is deselected. If that
    ''' entry has no row in the view, all rows end up deselected and AsmActiveNode stays unchanged.
    ''' An unknown ID changes nothing.
    ''' </summary>
    Public Sub ActivateNode(ByVal NodeID As Integer)
        'loop through nodes and select node with NodeID has MyID == NodeID
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.MyID = NodeID Then
                For Each item As ListViewItem In NodeListView.Items
                    If item.Tag Is lve Then
                        AsmActiveNode = lve                'make active node
                        item.Selected = True        'select it
                    Else
                        item.Selected = False       'deselect others
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Falls back to the first selected node, and returns 0 when there is neither an active node
    ''' nor a selection.
    ''' </summary>
    Public Function GetActiveNode() As Integer
        If AsmActiveNode IsNot Nothing Then
            Return AsmActiveNode.MyID
        Else
            Return GetSelectedNode()
        End If
    End Function

    ''' <summary>
    ''' Re-initialises the browser before RaiseNewActiveNode is called, so the notification follows
    ''' the reload.
    ''' </summary>
    Public Sub Synchronize()
        Initialize()
        RaiseNewActiveNode()
    End Sub

    Public Function GetActiveNodeType() As String
        If AsmActiveNode IsNot Nothing Then
            Return AsmActiveNode.GetStereoType
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' The search starts at the node itself, so a node that already has the stereotype returns its
    ''' own ID. Otherwise it climbs MyParentNode, and returns 0 at the root or for an unknown ID.
    ''' Example: a trial asked for "SESSION" returns the ID of its session ancestor.
    ''' </summary>
    Public Function GetParentNodeOfType(ByVal NodeID As Integer, ByVal Stereotype As String) As Integer
        For Each lve As ListViewEntry In AsmCurrentNodes
            'find node
            If lve.MyID = NodeID Then

                'go up tree until parent node of type 'Type' is found or root node
                While lve.GetStereoType <> Stereotype
                    lve = lve.MyParentNode
                    If lve Is Nothing Then Return 0
                End While

                'return id of parent node found
                Return lve.MyID
            End If
        Next
        Return 0
    End Function

    Public Function GetSelectedNodeType() As String
        'note for now more than one node cannot be selected/active
        If NodeListView.SelectedItems.Count > 0 AndAlso NodeListView.SelectedItems(0).Tag IsNot Nothing Then
            Return DirectCast(NodeListView.SelectedItems(0).Tag, ListViewEntry).GetStereoType
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Bases the suggestion on the entry of that stereotype with the latest MyCreatedTime. Because
    ''' the comparison is strict, a tie keeps the entry that comes first in AsmCurrentNodes.
    ''' </summary>
    Public Function GetNextName(ByVal Stereotype As String) As String

        'find last entry of type 'Stereotype'
        Dim lastCreated As ListViewEntry = Nothing
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.GetStereoType = Stereotype Then
                If lastCreated Is Nothing OrElse lastCreated.MyCreatedTime < lve.MyCreatedTime Then
                    lastCreated = lve
                End If
            End If
        Next

        If lastCreated Is Nothing Then
            'no entries of 'Stereotype' found, either find a SESSION entry for a TRIAL and name it SESSION01, or return nothing
            For Each lve As ListViewEntry In AsmCurrentNodes
                ' When no trial exists yet, the first session's name plus "01" is suggested; for
                ' example, session "S3" gives "S301".
                If Stereotype = "TRIAL" AndAlso lve.GetStereoType = "SESSION" Then
                    Return lve.Name & "01"
                End If
            Next
            Return String.Empty
        Else
            Dim NextName As String = IncrementTrailingNumber(lastCreated.Name)
            ' A result equal to the input is treated as a name with no trailing number, so "01" is
            ' appended; for example, "Walk" gives "Walk01".
            If NextName = lastCreated.Name Then
                'string has no trailing numbers, append '01'
                Return lastCreated.Name & "01"
            End If
            Return NextName
        End If
    End Function


    ''' <summary>
    ''' Handles only the "TYPE" variable, returning the default type string for a known stereotype.
    ''' Every other case returns Nothing.
    ''' </summary>
    Public Function GetDiscreteDataAttribute(ByVal DataType As String, ByVal Variable As String, ByVal Attribute As String) As Object
        Dim typeIndex As Integer = Array.IndexOf(StereoTypeStrings, DataType)
        If typeIndex >= 0 Then
            Select Case Variable
                Case "TYPE"
                    Return NodeTypes(typeIndex).GetDefaultTypeString
            End Select
        End If
        Return Nothing
    End Function

    'will check for variable from the node of type DataType on inheritance path, or active node (then selected node) if none is provided
    'if variable is not found will return data with attribute DEFAULT
    Public Function GetDiscreteData(ByVal NodeID As Integer, ByVal DataType As String, ByVal Variable As String) As Object
        ' NodeID 0 is replaced by the active node's ID. With no active node, 0 matches no entry
        ' and Nothing is returned.
        If NodeID = 0 AndAlso AsmActiveNode IsNot Nothing Then NodeID = AsmActiveNode.MyID

        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.MyID = NodeID Then

                'return variable, if not variable is found, goes up heirarchy until found or until root node is reached
                Dim var As Object = lve.GetENFEntry(DataType, Variable)
                ' A missing or empty value on the node itself jumps to NextName, which re-enters
                ' NextLevel with the same node before climbing to its parents.
                If var Is Nothing OrElse Not var <> "" Then
                    GoTo NextName
                Else
                    Return var
                End If
' At each level, the value is read only when DataType starts with that node's stereotype and is
' longer than it. Example: "SESSION_INFO" asked of a trial fails the prefix test on the trial
' itself, then is looked up on the session above it.
NextLevel:
                'if prefix length as data type, try it
                Dim stereoType As String = lve.GetStereoType
                ' Applies when DataType begins with this node's stereotype and is longer. For
                ' example, on a "SESSION" node a DataType of "SESSION_INFO" is looked up in
                ' that section.
                If DataType.Length > stereoType.Length AndAlso DataType.Substring(0, stereoType.Length) = stereoType Then
                    var = lve.GetENFEntry(DataType, Variable)
                    If Not var Is Nothing AndAlso var <> "" Then Return var
                End If

                'go up to the parent node
                lve = lve.MyParentNode
NextName:
                If lve IsNot Nothing Then GoTo NextLevel
                ' After the root is passed, whatever the last lookup gave is returned, which may
                ' be Nothing or an empty value.
                Return var
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Value must not be Nothing, because it is converted with ToString. If SetENFEntry returns
    ''' False, nothing is saved or redrawn; otherwise the file is saved and only that entry's row is
    ''' refreshed.
    ''' </summary>
    Public Sub SetDiscreteData(ByVal NodeID As Integer, ByVal DataType As String, ByVal Variable As String, ByVal Value As Object)

        'set value of Variable in DataType to Value
        'saves file and updates listview
        For Each lve As ListViewEntry In AsmCurrentNodes
            If NodeID = lve.MyID Then
                If Not lve.SetENFEntry(DataType, Variable, Value.ToString) Then
                    Exit Sub
                End If
                lve.SaveENF()
                RefreshListViewEntry(lve)
                Exit Sub
            End If
        Next

    End Sub


End Class
