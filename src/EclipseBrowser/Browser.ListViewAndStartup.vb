' Implements the browser control's node list, its startup sequence, and its responses to external
' requests to open a file. UpdateListView rebuilds the column set from
' Preferences.ColumnLayoutArray and then adds one row per visible node. RefreshListViewItem fills
' each row's cells through SetSubItem, and the owner-draw and double-click handlers map a list
' column back to its layout entry as column index minus one, because column 0 only holds images.
' Initialize runs once from OnLoad and ends by choosing the starting folder. The registry-event
' handlers may be called off the UI thread, so they marshal themselves back onto it before
' touching controls.
Imports System.Management

Partial Public Class Browser
  Inherits System.Windows.Forms.UserControl

#Region "Initialization"

#Region "Initialization of Members"

#End Region

#End Region

#Region "Main tree view and list view"
  ''' <summary>
  ''' Rebuilds the whole list from AsmCurrentNodes, keeping only names that start with filter,
  ''' compared case-insensitively. For example, filter "ab" keeps "Abc", while "a" is skipped
  ''' because it is shorter than the filter. An empty filter keeps every entry whose DisplayInList
  ''' is set.
  ''' </summary>
  Private Sub UpdateListView(Optional ByVal filter As String = "")
    ' BeginUpdate here and EndUpdate at the end stop the control from repainting once per added
    ' row.
    Me.NodeListView.BeginUpdate()

    ' Build a list of the indeces of the currently-selected items
    Dim selectedIDs As New List(Of Integer)
    ' Items are about to be cleared, so selection is remembered by the entries' MyID values and
    ' restored row by row below.
    For Each listItem As ListViewItem In Me.NodeListView.SelectedItems
      If listItem.Tag IsNot Nothing Then selectedIDs.Add(CType(listItem.Tag, ListViewEntry).MyID)
    Next
    Me.NodeListView.Items.Clear()

    ' Column 0 is special and always has the images
    Me.NodeListView.Columns.Clear()
    Me.NodeListView.Columns.Add("", 22)
    ' Layout entry k becomes list column k+1. The drawing and double-click handlers depend on this
    ' offset.
    For Each personalizedColumn In Preferences.ColumnLayoutArray
      Me.NodeListView.Columns.Add(personalizedColumn.MyName, personalizedColumn.MyWidth)
    Next

    ' A sort direction icon is shown only when the user has sorted by a column, and it goes on
    ' LastClickedColumn.
    If Not ListViewEntry.bSortByDefault Then
      If ListViewEntry.bSortAscending Then
        Me.NodeListView.Columns(LastClickedColumn).ImageIndex = 10
      Else
        Me.NodeListView.Columns(LastClickedColumn).ImageIndex = 9
      End If
    End If

    Dim entry As ListViewEntry
    ' Insert the original set
    For Each entry In AsmCurrentNodes
      If Not entry.DisplayInList Then Continue For
      If filter.Length > 0 Then
        Dim nodeName As String = entry.Name
        If nodeName.Length < filter.Length OrElse String.Compare(nodeName.Substring(0, filter.Length), filter, True) <> 0 Then
          Continue For
        End If
      End If
      Dim type As ENodeTypes = entry.GetNodeType()
      ' The item's own text stays empty because column 0 shows only the image. All visible text
      ' lives in the subitems created by RefreshListViewItem.
      Dim item As ListViewItem = Me.NodeListView.Items.Add("")
      item.Tag = entry
      item.ImageIndex = type
      ' Turning this off lets each subitem keep its own BackColor, which the Name and force plate
      ' cells set individually.
      item.UseItemStyleForSubItems = False
      If entry.MyIsMarked Then
        ' A marked entry uses the image ten slots after its node type's image.
        item.ImageIndex = type + 10
      End If
      RefreshListViewItem(item)
      If selectedIDs.IndexOf(entry.MyID) >= 0 Then item.Selected = True
    Next
    Me.NodeListView.EndUpdate()
  End Sub
  ''' <summary>
  ''' Returns the specified listviewsubitem, creating it if necessary
  ''' </summary>
  Private Function SetSubItem(ByRef item As ListViewItem, ByRef col As Integer, ByRef str As String) As ListViewItem.ListViewSubItem
    ' Subitems are appended when missing. Callers fill columns in increasing order starting at 1,
    ' so the appended subitem lands exactly at index col.
    If item.SubItems.Count <= col Then
      Return item.SubItems.Add(str)
    Else
      ' Text is written only when it differs, which avoids needless changes when an existing row
      ' is refreshed.
      If item.SubItems(col).Text <> str Then
        item.SubItems(col).Text = str
      End If
      Return item.SubItems(col)
    End If
  End Function

  ''' <summary>
  ''' Walks the layout once with columnCounter, so the cell for layout entry k is written at subitem
  ''' k+1. It can be called repeatedly on an existing row, because SetSubItem updates cells in
  ''' place.
  ''' </summary>
  Private Sub RefreshListViewItem(ByRef item As ListViewItem)
    Dim lve As ListViewEntry = item.Tag
    ' Counts force plate columns, starting at 1. Each one reads and writes its own key in
    ' MyFPStrikes, so the second force plate column uses key 2.
    Dim extensionCounter As Integer = 1
    Dim columnCounter As Integer = 1

    For Each col In Preferences.ColumnLayoutArray
      Select Case col.Type
        Case Preferences.EColumnType.Name
          If lve.MyShowPath Then
            ' When the internal path is shown, both the row and the name cell are tinted. The cell
            ' needs its own colour because subitems do not inherit the item style here.
            item.BackColor = Color.LightBlue
            SetSubItem(item, columnCounter, lve.NameWithInternalPath).BackColor = Color.LightBlue
          Else
            SetSubItem(item, columnCounter, lve.Name)
          End If

        Case Preferences.EColumnType.Files
          ' Files are a listviewsubitem with no actual text, only images which are filled in below in the drawing event handler
          SetSubItem(item, columnCounter, "")

        Case Preferences.EColumnType.Created
          ' An unset time compares equal to Nothing, which leaves the cell blank instead of
          ' showing the default date.
          If lve.MyCreatedTime <> Nothing Then
            SetSubItem(item, columnCounter, lve.MyCreatedTime.ToShortDateString & " " & lve.MyCreatedTime.ToShortTimeString)
          Else
            SetSubItem(item, columnCounter, "")
          End If

        Case Preferences.EColumnType.Modified
          If lve.MyModifiedTime <> Nothing Then
            SetSubItem(item, columnCounter, lve.MyModifiedTime.ToShortDateString & " " & lve.MyModifiedTime.ToShortTimeString)
          Else
            SetSubItem(item, columnCounter, "")
          End If

        Case Preferences.EColumnType.Description _
            , Preferences.EColumnType.Notes _
            , Preferences.EColumnType.Type _
            , Preferences.EColumnType.Classification _
            , Preferences.EColumnType.Gender _
            , Preferences.EColumnType.Side _
            , Preferences.EColumnType.Diagnosis _
            , Preferences.EColumnType.Injury _
            , Preferences.EColumnType.Pathology _
            , Preferences.EColumnType.Activity
          '----------- ENF values ------------
          Dim subitem As ListViewItem.ListViewSubItem = SetSubItem(item, columnCounter, lve.MyENFStrings(col.Type).MyString)
          ' The subitem's Tag keeps the entry object itself, so edits made by the double-click
          ' handler update the entry directly before it is saved.
          subitem.Tag = lve.MyENFStrings(col.Type)

        Case Preferences.EColumnType.ForcePlate
          '----------- Force plate (extension-based) ------------
          'For this case, the column is a collection of ENF type: there aare actually multiple columns of subitems
          ' corresponding to the possible forceplate impact values
          If lve.GetNodeType = ENodeTypes.ETrial Then
            If Not lve.MyFPStrikes.Contains(extensionCounter) Then
              ' A missing key is created with the first strike string as its default. As a result,
              ' every trial row gains one entry per force plate column the first time it is drawn.
              lve.MyFPStrikes.Add(extensionCounter, New FPENFEntry(Preferences.ForceplateStrikeStrings(0)))
            End If
            Dim value As String = CType(lve.MyFPStrikes(extensionCounter), FPENFEntry).MyString
            Dim index As Integer = Array.IndexOf(Preferences.ForceplateStrikeStrings, value)
            If index < 0 Then index = 0 ' Either the listview is configured to a different schema, or the enf file says something funny
            ' This expects col.MyValues to be parallel to ForceplateStrikeStrings: the same index
            ' gives both the stored string and the label and colour shown.
            Dim subitem As ListViewItem.ListViewSubItem = SetSubItem(item, columnCounter, col.MyValues(index).MyValue)
            subitem.BackColor = col.MyValues(index).MyColour
            subitem.Tag = lve.MyFPStrikes(extensionCounter)
            extensionCounter += 1
          Else
            SetSubItem(item, columnCounter, "")
          End If
      End Select
      columnCounter += 1
    Next

  End Sub
  ''' <summary>
  ''' Several rows can share one entry, so every row whose Tag is this exact object is refreshed.
  ''' Matching is by reference, not by ID.
  ''' </summary>
  Private Sub RefreshListViewEntry(ByRef lve As ListViewEntry)
    ' Refresh all instances of this listviewentry
    For Each item As ListViewItem In NodeListView.Items
      If item.Tag Is lve Then RefreshListViewItem(item)
    Next
  End Sub
  Private Sub UpdateSearchSchemeDropDown()
    ' The name is captured before the list is cleared, so the last-used scheme can be reselected
    ' after the schemes are reloaded.
    Dim CurrentSchemeName As String = Preferences.LastSearchSchemeUsed
    SchemeDropDown.Items.Clear()
    Dim originalScheme As New SearchScheme("Default")
    originalScheme.CopySchemesFromProgramDataToPublicFolders()
    AsmSearchSchemes.LoadSchemes(originalScheme, False)
    For Each SchemeName As String In AsmSearchSchemes.GetNames()
      SchemeDropDown.Items.Add(SchemeName)
    Next
    ' Falls back to the first scheme if the remembered name no longer exists. If no schemes are
    ' loaded, nothing is selected.
    If CurrentSchemeName IsNot Nothing AndAlso SchemeDropDown.Items.IndexOf(CurrentSchemeName) >= 0 Then
      SchemeDropDown.SelectedItem = CurrentSchemeName
    ElseIf SchemeDropDown.Items.Count > 0 Then
      SchemeDropDown.SelectedIndex = 0
    End If
  End Sub

#End Region

#Region "User Control Functions"
  Private Sub Initialize()
    ' The flag makes Initialize run its setup once, even if OnLoad fires again.
    If MyIsInitialized Then Exit Sub
    MyIsInitialized = True
    GlobalUtilities.Utils.UsePublicDataFoldersInsteadOfProgramData = True
    GlobalUtilities.Utils.ApplicationDirectory = "Eclipse"
    GlobalUtilities.Utils.ManufacturerDirectory = "Valnebex"
    Preferences.InitializeGlobalSettings()

    'Evil Reflection code to set listview and treeview double-buffered, improving scrolling performance dramatically
    Dim doubleBufferPropertyInfo As System.Reflection.PropertyInfo = GetType(Control).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
    ' DoubleBuffered is a non-public property of Control, so it can only be set through
    ' reflection.
    doubleBufferPropertyInfo.SetValue(NodeListView, True, Nothing)
    doubleBufferPropertyInfo.SetValue(FolderTreeView, True, Nothing)

    ' The stored value, which defaults to True when absent, decides whether the main panel starts
    ' collapsed.
    SetMainPanelCollapsed(My.Computer.Registry.GetValue(REG_KEY, TreeViewVisible, True))
    AddHandler MainViewSplitContainer.SplitterMoved, AddressOf HandleSplitterMoved
    AddHandler SearchViewSplitContainer.SplitterMoved, AddressOf HandleSplitterMoved
    If Not My.Computer.Keyboard.AltKeyDown Then
      ' The third tab is kept only if Alt is held while the control loads. Its splitter handler
      ' and distance are set up only in that case.
      EclipseTabCtrl.TabPages.RemoveAt(2)
    Else
      AddHandler QuickViewSplitContainer.SplitterMoved, AddressOf HandleSplitterMoved
      QuickViewSplitContainer.SplitterDistance = CInt(My.Computer.Registry.GetValue(REG_KEY, SplitterDistance, MainViewSplitContainer.SplitterDistance))
    End If
    ' All splitters restore their positions from the same stored SplitterDistance value.
    MainViewSplitContainer.SplitterDistance = My.Computer.Registry.GetValue(REG_KEY, SplitterDistance, MainViewSplitContainer.SplitterDistance)
    SearchViewSplitContainer.SplitterDistance = My.Computer.Registry.GetValue(REG_KEY, SplitterDistance, MainViewSplitContainer.SplitterDistance)

    '------ Release folder-checking equipment in case the indicated dir is unavailable
    TextBrowser.Navigate("about:blank")

    '------ Set up our image getter for better performance than subitem imageindexes in virtual mode
    NodeName.ImageGetter = AddressOf ImageGetter
    '------ Initialize listview and subsystem menus
    UpdateSearchSchemeDropDown()

    ' ------ Load application data
    If AsmReadFusionXMLFile AndAlso Not Preferences.FusionXMLFileFolder = String.Empty Then
      ' The file is looked for only when reading is enabled and a folder is configured.
      Dim XMLFilePath As String = IO.Path.Combine(Preferences.FusionXMLFileFolder, "Valnebex.XML")

      If System.IO.File.Exists(XMLFilePath) Then
        AsmFusionXMLFilePath = XMLFilePath
        Try
          Dim fusionDoc As XDocument = XDocument.Load(XMLFilePath)

          Dim noNamespace As XNamespace = XNamespace.Get("")
          Dim personalData As XName = noNamespace.GetName("personaldata")
          Dim databasePath As XName = noNamespace.GetName("databasepath")
          ' Value on an empty element sequence gives Nothing, so a missing personaldata or
          ' databasepath element skips this block.
          If (fusionDoc.Descendants(personalData).Descendants(databasePath).Value) IsNot Nothing Then
            Dim fusionPath As String = (fusionDoc.Descendants(personalData).Descendants(databasePath).Value)
            If IO.Directory.Exists(fusionPath) Then
              SetCurrentFolder(fusionPath, True)
              ' Any exception while loading or reading the XML is caught and ignored.
              ' AsmFoundFusionDatabase then stays False, and the fallback below chooses the
              ' folder.
              AsmFoundFusionDatabase = True
            End If
          End If
        Catch ex As Exception
        End Try
      End If
    End If
    ' Without a database from the XML file, the configured startup database is used if there is
    ' one; otherwise the current folder is reopened.
    If Not AsmFoundFusionDatabase Then
      If Preferences.StartupDatabase IsNot Nothing Then
        SetCurrentFolder(Preferences.StartupDatabase.Folder, False, True)
      Else
        SetCurrentFolder(AsmCurrentFolder, False, True)
      End If
    End If

    If (AsmHostApplicationName = "Polygon") Then
      ' Enable external applications to raise an event in Eclipse to show a specified report after launch
      ' by setting this regvalue
      Dim fullPathToOpen As String
      fullPathToOpen = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenPGReportAfterLaunch", ""), String)
      If Not String.IsNullOrEmpty(fullPathToOpen) AndAlso IO.File.Exists(fullPathToOpen) Then
        ' The registry value is cleared before the event is raised, so the request is handled only
        ' once, even across later launches.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenPGReportAfterLaunch", "")
        RaiseEvent EditNode("REPORT", GetNodeIDFromPath(fullPathToOpen))
      End If

    ElseIf (AsmHostApplicationName = "NEXUS") Then
      ' Enable external applications to raise an event in Eclipse to show a specified trial after launch
      ' by setting this regvalue
      Dim fullPathToOpen As String
      fullPathToOpen = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenNexusTrialAfterLaunch", ""), String)
      If Not String.IsNullOrEmpty(fullPathToOpen) AndAlso IO.File.Exists(fullPathToOpen) Then
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenNexusTrialAfterLaunch", "")
        RaiseEvent EditNode("TRIAL", GetNodeIDFromPath(fullPathToOpen))
      End If
    End If


  End Sub

  ''' <summary>
  ''' Any exception from base loading or Initialize is reported in a message box.
  ''' MyControlIsInitialized is still set to True afterwards.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As EventArgs)
    Try
      MyBase.OnLoad(e)
      Initialize()
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show("Exception in function OnLoad(): " & ex.Message)
    End Try
    MyControlIsInitialized = True
  End Sub

#End Region

#Region "Registry Events"
  ''' <summary>
  ''' Receives an event whose args come from System.Management, possibly on a non-UI thread. The
  ''' registry value is read first so an empty request exits without marshalling.
  ''' </summary>
  Private Sub HandlePolygonRegistryEvent(ByVal sender As Object, ByVal e As EventArrivedEventArgs)
    Dim fullPathToOpen As String
    fullPathToOpen = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenPolygonReport", ""), String)
    If String.IsNullOrEmpty(fullPathToOpen) Then Exit Sub

    If (Me.InvokeRequired) Then
      ' Re-enters this same handler on the UI thread, where the value is read again and then
      ' handled.
      Me.Invoke(New PolygonRegistryEventHandler(AddressOf HandlePolygonRegistryEvent), New Object() {sender, e})
    Else
      ' The value is cleared so the same request is not processed twice.
      My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenPolygonReport", "")
      If fullPathToOpen <> "" Then
        Dim rootPath As String = System.IO.Path.GetDirectoryName(fullPathToOpen)
        ' The database root is two levels above the report file. For example, C:\Db\Session\R.x
        ' gives C:\Db.
        rootPath = System.IO.Path.GetDirectoryName(rootPath)
        If rootPath <> AsmCurrentFolder Then
          SetCurrentFolder(rootPath, True)
        End If

        ' The report will already be selected in the listview, so all we have to do is select its tab
        Dim id As Integer = GetNodeIDFromPath(fullPathToOpen)
        ' A non-positive ID means the path did not resolve to a node, so no event is raised.
        If id > 0 Then
          RaiseEvent EditNode("REPORT", id)
        End If
      End If
    End If
  End Sub

  Private Sub HandleNexusRegistryEvent(ByVal sender As Object, ByVal e As EventArrivedEventArgs)
    Dim fullPathToOpen As String
    fullPathToOpen = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenNexusTrial", ""), String)
    If String.IsNullOrEmpty(fullPathToOpen) Then Exit Sub

    If (Me.InvokeRequired) Then
      Me.Invoke(New NexusRegistryEventHandler(AddressOf HandleNexusRegistryEvent), New Object() {sender, e})
    Else
      My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenNexusTrial", "")
      If fullPathToOpen <> "" Then
        ' A trial's folder is the file's immediate parent directory, one level up, unlike a
        ' report.
        Dim rootPath As String = System.IO.Path.GetDirectoryName(fullPathToOpen)
        If rootPath <> AsmCurrentFolder Then
          SetCurrentFolder(rootPath, True)
        End If

        ' The trial will already be selected in the listview, so all we have to do is select its tab
        Dim id As Integer = GetNodeIDFromPath(fullPathToOpen)
        If id > 0 Then
          RaiseEvent EditNode("TRIAL", id)
          Dim processes() As Process = Process.GetProcessesByName("Nexus")
          ' Only the first running process with that name is brought to the foreground.
          For Each prog As Process In processes
            AppActivate(prog.Id)
            Exit For
          Next
        End If
      End If
    End If
  End Sub

#End Region

#Region "ListView Drawing"
  Private Sub NodeListView_DrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs) Handles NodeListView.DrawSubItem
    ' ColumnIndex maps to the layout by subtracting one. For example, list column 3 uses
    ' ColumnLayoutArray(2).
    If e.ColumnIndex > 0 Then ' column zero is drawn by caller
      If Preferences.ColumnLayoutArray((e.ColumnIndex - 1)).Type = Preferences.EColumnType.Files Then
        '----------- Files column: draw the file symbols -----------
        Dim lve As ListViewEntry = CType(e.Item.Tag, ListViewEntry)
        Dim symbols As ArrayList = lve.GetFileSymbolIndices
        If symbols IsNot Nothing Then
          Dim xLoc As Integer = e.Bounds.Left
          Dim yLoc As Integer = e.Bounds.Top
          For Each index As Integer In symbols
            ' Each file symbol is drawn at the cell's left edge plus its own offset from
            ' FileSymbolOffsetMap. The double-click handler uses the same offsets for hit testing.
            e.Graphics.DrawImage(Me.FileSymbols.Images(index), xLoc + FileSymbolOffsetMap(index), yLoc)
          Next
        End If
      ElseIf Preferences.ColumnLayoutArray((e.ColumnIndex - 1)).Type = Preferences.EColumnType.ForcePlate Then
        '----------- Force plate column (extension-based): draw the cell background and then the text -----------
        e.DrawBackground()
        ' The background is drawn first so the BackColor set in RefreshListViewItem shows behind
        ' the strike label.
        e.DrawText()
      Else
        e.DrawDefault = True
      End If
    Else
      e.DrawDefault = True
    End If
  End Sub

  Private Sub NodeListView_DrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) Handles NodeListView.DrawColumnHeader
    ' The show-tree and hide-tree buttons are placed over the image column's header. Exactly one
    ' of them is visible, the opposite of the tree's current visibility.
    If e.ColumnIndex = 0 Then
      Me.ShowTreeBtn.Visible = Not Me.FolderTreeView.Visible
      Me.HideTreeBtn.Visible = Me.FolderTreeView.Visible
      Me.ShowTreeBtn.Location = e.Bounds.Location
      Me.ShowTreeBtn.Size = e.Bounds.Size
      Me.HideTreeBtn.Location = e.Bounds.Location
      Me.HideTreeBtn.Size = e.Bounds.Size
    End If
    e.DrawDefault = True
  End Sub

#End Region

#Region "Move up"
  Private Sub FolderUpBtn_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles FolderUpBtn.Click
    ' At a root such as "C:\", GetPathRoot returns the folder itself, so there is no parent to
    ' move to.
    If Globals.AsmCurrentFolder = IO.Path.GetPathRoot(Globals.AsmCurrentFolder) Then
      ' Already at the root
    Else
      SetCurrentFolder(IO.Path.GetDirectoryName(AsmCurrentFolder), True)
    End If
  End Sub
#End Region

#Region "ListView Mouse Handling"
  Private Sub NodeListView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NodeListView.MouseDoubleClick
    For Each item As ListViewItem In NodeListView.Items
      ' Finds the clicked row by its vertical range, then finds the clicked cell within that row.
      If item.Bounds.Top <= e.Y AndAlso item.Bounds.Bottom >= e.Y Then
        'Pick a sub item
        Dim lve As ListViewEntry = CType(item.Tag, ListViewEntry)
        For i As Integer = 1 To Preferences.ColumnLayoutArray.Count
          ' Rows can have fewer subitems than layout columns, so the search stops at the last
          ' existing cell.
          If i >= item.SubItems.Count Then Exit For
          Dim subItem As ListViewItem.ListViewSubItem = item.SubItems(i)
          If subItem.Bounds.Contains(e.X, e.Y) Then
            Select Case Preferences.ColumnLayoutArray(i - 1).Type
              Case Preferences.EColumnType.Files
                '----------- Files column: If the user is clicking somewhere in particular, select or launch that row in the indicated tab -----------
                Dim symbols As ArrayList = lve.GetFileSymbolIndices
                If symbols IsNot Nothing Then
                  Dim xLoc As Integer = subItem.Bounds.Left
                  Dim yLoc As Integer = subItem.Bounds.Top
                  For Each index As Integer In symbols
                    ' Each symbol's hit area is 12 pixels wide from its drawn offset. For example,
                    ' with Left 100 and offset 24, clicks at x 124 to 135 open that file.
                    If e.X >= xLoc + FileSymbolOffsetMap(index) AndAlso e.X < xLoc + FileSymbolOffsetMap(index) + 12 Then
                      Dim extension As EclipseExtension = lve.GetExtensionFromImageIndex(index)
                      OpenFile(lve, extension)
                    End If
                  Next
                End If
                Exit Sub

              Case Preferences.EColumnType.ForcePlate
                '----------- Force plate column: Get the selected forceplate impact index based on keyboard state and increment it -----------
                ' Get the current value for this extension
                If subItem.Tag IsNot Nothing Then
                  ' Advances to the next strike string and wraps past the end. An unrecognised
                  ' string gives IndexOf -1, which becomes 0. Ctrl or Alt overrides this with the
                  ' left or right strike index.
                  Dim index As Integer = Array.IndexOf(Preferences.ForceplateStrikeStrings, CType(subItem.Tag, FPENFEntry).MyString) + 1
                  If index >= Preferences.ForceplateStrikeStrings.Length Then index = 0
                  If My.Computer.Keyboard.CtrlKeyDown Then
                    index = Preferences.LeftStrikeIndex
                  ElseIf My.Computer.Keyboard.AltKeyDown Then
                    index = Preferences.RightStrikeIndex
                  End If
                  CType(subItem.Tag, FPENFEntry).MyString = Preferences.ForceplateStrikeStrings(index)
                  subItem.Text = Preferences.ColumnLayoutArray(i - 1).MyValues(index).MyValue
                  subItem.BackColor = Preferences.ColumnLayoutArray(i - 1).MyValues(index).MyColour
                  lve.SaveENF()
                End If
                Exit Sub

              Case Preferences.EColumnType.Description _
                , Preferences.EColumnType.Notes _
                , Preferences.EColumnType.Type _
                , Preferences.EColumnType.Classification _
                , Preferences.EColumnType.Gender _
                , Preferences.EColumnType.Side _
                , Preferences.EColumnType.Diagnosis _
                , Preferences.EColumnType.Injury _
                , Preferences.EColumnType.Pathology _
                , Preferences.EColumnType.Activity
                '----------- ENF values: summon the appropriate dropdown text editor for the newly-selected value -----------
                If Preferences.ColumnLayoutArray(i - 1).MyValues.Count > 0 Then
                  ' A dropdown list is specified in our preferences (from column definitions)
                  Dim bounds As Rectangle = subItem.Bounds
                  FixedStringDropDown.Parent = NodeListView
                  FixedStringDropDown.Bounds = bounds
                  FixedStringDropDown.Items.Clear()
                  For Each value As Preferences.ColumnValue In Preferences.ColumnLayoutArray(i - 1).MyValues
                    FixedStringDropDown.Items.Add(value.MyValue)
                  Next
                  ' A trailing blank choice allows the value to be cleared. The height fits every
                  ' item plus one row, so 3 values plus the blank give 5 × ItemHeight.
                  FixedStringDropDown.Items.Add("")
                  FixedStringDropDown.MaxDropDownItems = FixedStringDropDown.Items.Count
                  FixedStringDropDown.DropDownHeight = (1 + FixedStringDropDown.Items.Count) * FixedStringDropDown.ItemHeight
                  FixedStringDropDown.Visible = True
                  FixedStringDropDown.DroppedDown = True
                  ' The column, entry and subitem are stored together on the dropdown's Tag, so
                  ' the chosen value can be written back to the right place.
                  FixedStringDropDown.Tag = New Preferences.FixedValueDropDownUtilityClass(Preferences.ColumnLayoutArray(i - 1), lve, subItem)

                Else
                  ' No dropdown list was specified in our preferences, so describe and plug in a freetext view
                  Dim dlg As New EnterTextDialog
                  dlg.Text = Preferences.ColumnLayoutArray(i - 1).MyName
                  dlg.TextBox.Text = CType(subItem.Tag, Globals.StringENFEntry).MyString
                  If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Modified values are reflected live in the parent LVE and subitem
                    CType(subItem.Tag, Globals.StringENFEntry).MyString = dlg.TextBox.Text
                    subItem.Text = dlg.TextBox.Text
                    lve.SaveENF()
                  End If

                End If
                Exit Sub
            End Select
          End If
        Next
        '----------- Everything else the doubleclick will go into edit mode -----------
        If item.Bounds.Contains(e.X, e.Y) Then
          ' Reached only when the click fell outside the handled cell types. The row is then
          ' opened for editing.
          NodeEdit(CType(item.Tag, ListViewEntry))
        End If
      End If
    Next
  End Sub
#End Region

End Class
