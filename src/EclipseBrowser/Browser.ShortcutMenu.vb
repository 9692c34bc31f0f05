' Handles opening, renaming and the right-click shortcut menu for entries in the browser's list
' view. Opening dispatches on node type: a subject dialog, an external application reached through
' process activation and a registry value, the host through the EditNode event, or navigation into
' a folder. Right-click rebuilds the menu's submenus from the first selected entry's files and C3D
' versions, storing in each item's Tag what its click handler needs. Every handler rereads
' NodeListView.SelectedItems(0), so the selection must not change between opening the menu and
' clicking. Label edits are always cancelled and applied through ListViewEntry.Rename or by
' creating a new folder.
Option Strict Off
Imports System.IO
Partial Public Class Browser
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Report and trial entries are edited in the host, through EditNode, only when the host name
    ''' matches. Otherwise the entry's ENF path is written to a registry value, and the value name
    ''' depends on whether the other application was already running or had to be started.
    ''' </summary>
    Private Sub NodeEdit(ByRef lve As ListViewEntry)
        Select Case lve.GetNodeType()
            Case ENodeTypes.ESubject
                ' Shown modally, so NodeEdit does not return until the subject dialog is closed.
                Dim SubjectEdit As New SubjectView(lve.Name, lve.GetPath(-1, False))
                SubjectEdit.ShowDialog()

            Case ENodeTypes.EReport
                ' Recorded before any launch; CreateFolderNode also uses AsmActiveNode as the
                ' parent of new folders.
                AsmActiveNode = lve

                If AsmHostApplicationName <> "Polygon" Then

                    ' If any matching process exists, the first one is activated and the Return
                    ' ends NodeEdit, so no second instance is started.
                    Dim pArray() As Process = System.Diagnostics.Process.GetProcessesByName("PAT")
                    For Each p As Process In pArray

                        AppActivate(p.Id)

                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenPolygonReport", lve.GetENFPath)
                        Return

                    Next

                    ' Tries the numbered product folder under Program Files first.
                    Dim FilePath = My.Computer.FileSystem.SpecialDirectories.ProgramFiles
                    FilePath = Path.Combine(FilePath, "Valnebex")
                    FilePath = Path.Combine(FilePath, "Polygon4")
                    If Not Directory.Exists(FilePath) Then
                        ' GetDirectoryName drops the numbered folder, so the fallback is its
                        ' sibling folder under the same vendor folder.
                        FilePath = Path.Combine(Path.GetDirectoryName(FilePath), "Polygon")
                    End If
                    FilePath = Path.Combine(FilePath, "PAT.exe")
                    If File.Exists(FilePath) Then
                        ' Written before Process.Start so the value is already present when the
                        ' new process starts.
                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenPGReportAfterLaunch", lve.GetENFPath)
                        Process.Start(FilePath)
                    Else
                        MsgBox("Could not locate the Polygon executable at " & FilePath)
                    End If
                Else
                    RaiseEvent EditNode(lve.GetStereoType, lve.MyID)
                End If

            Case ENodeTypes.ETrial
                AsmActiveNode = lve
                ' Trials stay in the host for either of two host names. Unlike reports, the
                ' executable path below has no fallback folder.
                If AsmHostApplicationName <> "NEXUS" And AsmHostApplicationName <> "proCalc" Then

                    Dim pArray() As Process = System.Diagnostics.Process.GetProcessesByName("Nexus")
                    For Each p As Process In pArray

                        AppActivate(p.Id)

                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenNexusTrial", lve.GetENFPath)
                        Return

                    Next

                    Dim FilePath = My.Computer.FileSystem.SpecialDirectories.ProgramFiles
                    FilePath = Path.Combine(FilePath, "Valnebex")
                    FilePath = Path.Combine(FilePath, "Nexus")
                    FilePath = Path.Combine(FilePath, "Nexus.exe")
                    If File.Exists(FilePath) Then
                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DorneVo\ProEclipse", "OpenNexusTrialAfterLaunch", lve.GetENFPath)
                        Process.Start(FilePath)
                    Else
                        MsgBox("Could not locate the Nexus executable at " & FilePath)
                    End If
                Else
                    RaiseEvent EditNode(lve.GetStereoType, lve.MyID)
                End If

            Case Else
                ' The exact-type test excludes subclasses of FolderEntry. A plain folder is opened
                ' by moving into it under AsmCurrentFolder.
                If lve.GetType() Is GetType(ListViewEntryModule.FolderEntry) Then
                    SetCurrentFolder(System.IO.Path.Combine(AsmCurrentFolder, lve.Name), True, False)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' The item's Text is used only as the edit box, while the visible name lives in SubItems(1).
    ''' After an edit, Text is cleared and the name is moved into the subitem. An item with no Tag
    ''' is a placeholder for a folder that does not exist yet.
    ''' </summary>
    Private Sub NodeListView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles NodeListView.AfterLabelEdit

        e.CancelEdit = True 'Always cancel as the browser takes care of name changes

        Dim lvi As ListViewItem = NodeListView.Items(e.Item)

        If lvi.Tag IsNot Nothing Then
            ' A Nothing label means the edit was abandoned or left unchanged, so the old name is
            ' moved back into the subitem.
            If e.Label Is Nothing Then
                lvi.SubItems(1).Text = lvi.Text
                lvi.Text = ""
                Return
            End If

            ' Compares the new name with every item's displayed name using case-sensitive string
            ' equality. BeginEdit reopens the box so the user can choose another name.
            For Each otherItem As ListViewItem In NodeListView.Items()
                If otherItem.SubItems(1).Text = e.Label Then
                    MsgBox("Name already in use!")
                    lvi.BeginEdit()
                    Return
                End If
            Next

            Dim lvex As ListViewEntry = lvi.Tag
            ' The displayed name changes only when Rename reports success; otherwise the item
            ' keeps its previous display.
            If lvex.Rename(e.Label, FileWatcher) Then
                lvi.Text = ""
                lvi.SubItems(1).Text = e.Label
            End If

            ' Label editing is switched off again, so it stays possible only while some other code
            ' enables it.
            NodeListView.LabelEdit = False

        Else
            ' An unchanged label falls back to the placeholder's own Text. The placeholder's image
            ' index is passed on as the new folder's node type.
            Dim FolderName As String = Path.Combine(AsmCurrentFolder, If(e.Label Is Nothing, NodeListView.Items(e.Item).Text, e.Label))
            If Directory.Exists(FolderName) Then
                MsgBox("Name already in use!")
                lvi.BeginEdit()
                Return
            End If

            NodeListView.LabelEdit = False
            CreateFolderNode(FolderName, lvi.ImageIndex)
        End If

    End Sub

    ''' <summary>
    ''' Creates the directory, adds an entry under AsmActiveNode and casts the image index to
    ''' ENodeTypes for its type. It then refreshes the view and passes the entry to NodeEdit, which
    ''' dispatches on that type. For example, a subject type opens the subject dialog right away.
    ''' Any exception is reported in a message box rather than thrown.
    ''' </summary>
    Private Sub CreateFolderNode(ByVal folderName As String, ByVal NodeTypeIndex As Integer)
        Try
            If Directory.Exists(folderName) Then
                MsgBox("Name already in use!")
                Return
            End If

            Directory.CreateDirectory(folderName)
            Dim newFolder = AddFolderEntry(folderName, True, AsmActiveNode)
            newFolder.SetNodeType(CType(NodeTypeIndex, Globals.ENodeTypes))


            UpdateListView("")
            NodeEdit(newFolder)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub NodeListView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NodeListView.MouseClick

        ' The menu appears only for a right click with at least one item selected.
        If e.Button <> Windows.Forms.MouseButtons.Right OrElse NodeListView.SelectedItems.Count <= 0 Then
            Return
        End If

        'Enable IsMarked menu items as required
        ClearMarksToolStripMenuItem.Enabled = False
        ' Clear Marks is enabled when any entry in the current folder is marked, not only the
        ' selected ones.
        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.MyIsMarked Then ClearMarksToolStripMenuItem.Enabled = True
        Next

        Dim lvi As ListViewItem = NodeListView.SelectedItems(0)
        Dim lvex As ListViewEntry = lvi.Tag
        ' Database and unknown nodes get no shortcut menu at all.
        If lvex.GetNodeType = ENodeTypes.EEclipseDatabase Then
            Return
        ElseIf lvex.GetNodeType = ENodeTypes.EUnknownNode Then
            Return
        End If

        'Enable/Disable menu items as required
        Dim selCount As Integer = NodeListView.SelectedItems.Count
        Dim nodeType As String = lvex.GetNodeTypeString
        ' Only exact ToolStripMenuItem entries that carry a Tag are retitled, so separators and
        ' untagged items keep their text. The Tag indexes MenuStrings, and the node type name gets
        ' an "s" when more than one item is selected. Tag is read through late binding, which
        ' Option Strict Off permits.
        For Each menuEntry As Object In ShortcutMenu.Items
            If menuEntry.GetType Is GetType(ToolStripMenuItem) And menuEntry.Tag IsNot Nothing Then
                Dim menuItem As ToolStripMenuItem = menuEntry
                If selCount > 1 Then
                    menuItem.Text = MenuStrings(menuItem.Tag) & nodeType & "s"
                Else
                    menuItem.Text = MenuStrings(menuItem.Tag) & nodeType
                End If

                ' The Mark item shows as checked when at least one selected entry is already
                ' marked.
                If menuItem.Tag = EShortcutMenuTypes.EMenuMark Then
                    Dim MarkedExists As Boolean = False
                    For Each lvitem As ListViewItem In NodeListView.SelectedItems
                        Dim lve As ListViewEntry = lvitem.Tag
                        If lve.MyIsMarked Then
                            MarkedExists = True
                        End If
                    Next
                    menuItem.Checked = MarkedExists
                End If
            End If
        Next

        ' Submenus are rebuilt on every open; clearing them first stops items and click handlers
        ' from piling up.
        MIOpenFile.DropDownItems.Clear()
        MIDeleteFile.DropDownItems.Clear()
        MISaveVersion.DropDownItems.Clear()
        MIRestoreC3D.DropDownItems.Clear()

        Dim symbIndices As ArrayList = lvex.GetFileSymbolIndices

        Dim Path As String = lvex.GetPath(-1, False)

        ' A restore entry is added for each version slot k that has a file on disk. Version
        ' numbers are 1-based: for an entry path ending in Walk01, slot k = 0 looks for "Walk01.1"
        ' plus the C3D extension in the same folder.
        For k As Integer = 0 To Preferences.C3DVersionStrings.Length - 1
            If IO.File.Exists(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Path), System.IO.Path.GetFileNameWithoutExtension(Path) _
            & "." & (k + 1).ToString & ExtensionsList(EFileExtensions.C3D))) Then
                Dim mi = MIRestoreC3D.DropDownItems.Add(Preferences.C3DVersionStrings(k))
                mi.Tag = k + 1
                AddHandler mi.Click, AddressOf HandleRestoreC3D
            End If
        Next

        ' The symbol indices are the image indices of the entry's files. Save Version is offered
        ' only when the unversioned C3D (Index 0) is present, and it lists every version slot;
        ' overwriting is confirmed later in HandleSaveVersionClick.
        For Each item As Integer In symbIndices
            Dim ext As EclipseExtension = lvex.GetExtensionFromImageIndex(item)

            If ext.Extension = EFileExtensions.C3D AndAlso ext.Index = 0 Then
                For i As Integer = 0 To Preferences.C3DVersionStrings.Length - 1
                    Dim mi = MISaveVersion.DropDownItems.Add(Preferences.C3DVersionStrings(i))
                    mi.Tag = i + 1
                    AddHandler mi.Click, AddressOf HandleSaveVersionClick
                Next
            End If

            ' Files without a description get no Open or Delete entry. Both submenus carry the
            ' same EclipseExtension in Tag, which their handlers use to rebuild the file path.
            Dim DescriptionString As String = lvex.GetDescriptionFromImageIndex(item)
            If Not String.IsNullOrEmpty(DescriptionString) Then
                Dim mi = MIOpenFile.DropDownItems.Add(DescriptionString)
                mi.Tag = ext
                AddHandler mi.Click, AddressOf HandleOpenFileClick

                mi = MIDeleteFile.DropDownItems.Add(DescriptionString)
                mi.Tag = ext
                AddHandler mi.Click, AddressOf HandleDeleteFileClick
            End If
        Next

        ' A submenu is enabled only when it has entries. Open, Delete, Rename and Open Node also
        ' require a single selection; Save Version and Restore stay enabled with several selected,
        ' but their handlers act only on the first selected item.
        MIOpenFile.Enabled = MIOpenFile.DropDownItems.Count > 0
        MIDeleteFile.Enabled = MIDeleteFile.DropDownItems.Count > 0
        MISaveVersion.Enabled = MISaveVersion.DropDownItems.Count > 0
        MIRestoreC3D.Enabled = MIRestoreC3D.DropDownItems.Count > 0

        MIRenameNode.Enabled = selCount = 1
        MIOpenNode.Enabled = selCount = 1
        MIOpenFile.Enabled = MIOpenFile.Enabled AndAlso selCount = 1
        MIDeleteFile.Enabled = MIDeleteFile.Enabled AndAlso selCount = 1
        MIExportNode.DropDownItems.Clear()
        ' The export entry is offered only when an exporter path is configured and a single report
        ' is selected. The loop walks up the parents to the nearest patient node, whose
        ' SUBJECT_INFO globalid becomes the Tag. A missing id, or an exception while reading it,
        ' just leaves the entry out.
        If Preferences.ReportPolygonReportToFusionPath.Length > 0 AndAlso NodeListView.SelectedItems.Count = 1 AndAlso lvex.GetNodeType = ENodeTypes.EReport Then

            Dim ParentPatientNode As ListViewEntry = lvex.MyParentNode
            While ParentPatientNode IsNot Nothing AndAlso ParentPatientNode.GetNodeType <> ENodeTypes.EPatient
                ParentPatientNode = ParentPatientNode.MyParentNode
            End While

            If ParentPatientNode IsNot Nothing Then
                Try
                    Dim GlobalID As String = ParentPatientNode.GetENFEntry("SUBJECT_INFO", "globalid")
                    If GlobalID IsNot Nothing AndAlso GlobalID <> String.Empty Then
                        Dim FusionExportItem = New ToolStripMenuItem("Export to Fusion")
                        FusionExportItem.Tag = GlobalID
                        MIExportNode.DropDownItems.Add(FusionExportItem)
                        AddHandler FusionExportItem.Click, AddressOf ExportFusion
                    End If

                Catch ex As Exception

                End Try
            End If

        End If

        ' Hidden rather than disabled, so the export menu disappears whenever no export applies.
        If MIExportNode.DropDownItems.Count = 0 Then
            MIExportNode.Visible = False
        Else
            MIExportNode.Visible = True
        End If

        ' X and Y are relative to the list view, so the menu opens at the click point.
        ShortcutMenu.Show(NodeListView, e.X, e.Y)
    End Sub

    ''' <summary>
    ''' The Tag holds the patient's global id. The method works out a session date, copies the
    ''' videos named in the report's data file and any extra files into the report folder, then
    ''' starts the configured exporter. Any failure along the way ends in one generic message.
    ''' </summary>
    Private Sub ExportFusion(sender As Object, e As System.EventArgs)

        Try
            Dim subID As String = sender.Tag
            Dim selItem As ListViewEntry = NodeListView.SelectedItems(0).Tag
            ' Layout assumed: the report's ENF file sits in the report's own folder, and the folder
            ' above it is normally the session folder, named by the session date.
            Dim reportFolder As String = IO.Path.GetDirectoryName(selItem.GetENFPath)
            Dim parentFolder As String = IO.Path.GetDirectoryName(reportFolder)
            Dim folder As String = IO.Path.GetFileName(parentFolder)

            Dim year As Integer = 0
            Dim month As Integer = 0
            Dim day As Integer = 0
            Try

                ' The parent folder name is read as year-month-day separated by dashes. If any
                ' part is missing or not a number, the remaining parts stay 0 and the folder
                ' creation time is used.
                Dim idx = folder.IndexOf("-")
                ' Requiring idx > 0 rejects an empty leading part. The day is the whole remainder,
                ' so a name with a third dash fails to convert and the day stays 0.
                If (idx > 0) Then
                    year = Convert.ToInt32(folder.Substring(0, idx))
                    folder = folder.Substring(idx + 1)
                    idx = folder.IndexOf("-")
                    If (idx > 0) Then
                        month = Convert.ToInt32(folder.Substring(0, idx))
                        folder = folder.Substring(idx + 1)
                        day = Convert.ToInt32(folder)
                    End If
                End If
            Catch ex As Exception

            End Try
            Dim sessionDate As DateTime
            ' A zero part falls back to the folder's creation time. Out-of-range values such as
            ' month 13 make New DateTime throw, which the outer Catch reports as a failed export.
            If (day = 0 OrElse month = 0 OrElse year = 0) Then
                sessionDate = IO.Directory.GetCreationTime(parentFolder)
            Else
                sessionDate = New DateTime(year, month, day)
            End If


            ' The data file carries the report folder's own name, e.g. report "Gait" needs
            ' "Gait.dat". It exists only once the report has been saved.
            Dim dataFile As String = IO.Path.Combine(reportFolder, IO.Path.GetFileName(reportFolder) & ".dat")
            If Not IO.File.Exists(dataFile) Then
                MsgBox("Could not find the Polygon data files. Have you saved the report?")
                Return
            Else
                Dim bytes() As Byte = IO.File.ReadAllBytes(dataFile)
                Dim avifiles As New ArrayList()
                Dim invalidFileChars() As Char = IO.Path.GetInvalidFileNameChars()
                ' Scans the raw bytes for ".avi" or ".AVI" (mixed case is not matched) and walks
                ' backward to collect the file name. The walk stops at a zero byte, a backslash,
                ' an invalid file-name character or the start of the data. For example, bytes
                ' reading "C:\data\walk.avi" give "walk.avi".
                For pos As Integer = 0 To bytes.Length - 4
                    Dim videoName As String = Chr(bytes(pos)) & Chr(bytes(pos + 1)) & Chr(bytes(pos + 2)) & Chr(bytes(pos + 3))
                    If videoName = ".avi" OrElse videoName = ".AVI" Then
                        Dim nameIdx As Integer = pos - 1
                        While (nameIdx >= 0) AndAlso (bytes(nameIdx) <> 0) AndAlso (Chr(bytes(nameIdx)) <> "\") AndAlso Array.IndexOf(invalidFileChars, Chr(bytes(nameIdx))) < 0
                            videoName = Chr(bytes(nameIdx)) + videoName
                            nameIdx = nameIdx - 1
                            ' Continue For applies to the outer byte loop, so a name longer than
                            ' 250 characters is dropped and the scan moves on.
                            If ((pos - nameIdx) > 250) Then
                                Continue For
                            End If
                        End While
                        ' Duplicates are removed with case-sensitive matching, so each name is
                        ' copied only once.
                        If avifiles.IndexOf(videoName) < 0 Then
                            avifiles.Add(videoName)
                        End If
                    End If
                Next

                For Each fileName As String In avifiles
                    ' Videos are looked up in the parent folder and copied, overwriting, into the
                    ' report folder handed to the exporter. Names without a file there are
                    ' skipped.
                    If IO.File.Exists(IO.Path.Combine(parentFolder, fileName)) Then
                        IO.File.Copy(IO.Path.Combine(parentFolder, fileName), IO.Path.Combine(reportFolder, fileName), True)
                    End If
                Next

            End If

            'Find other files to copy
            For Each fileName As String In SubjectMeasurementsModule.ExtraFilesToCopy
                ' Entries may be absolute paths or names relative to the parent folder.
                If Not IO.File.Exists(fileName) Then
                    fileName = IO.Path.Combine(parentFolder, fileName)
                End If
                If IO.File.Exists(fileName) Then
                    IO.File.Copy(fileName, IO.Path.Combine(reportFolder, IO.Path.GetFileName(fileName)), True)
                End If
            Next

            ' The id is quoted, with embedded quotes escaped by a backslash: an id of ab"c becomes
            ' "ab\"c". The folder is quoted without escaping, and the date uses the current
            ' culture's short date format without quotes.
            Dim cmd As String = "-personid="
            cmd &= """" & subID.Replace("""", "\""") & """"
            cmd &= " -outputfolder="
            cmd &= """" & reportFolder & """"
            cmd &= " -sessiondate="
            cmd &= sessionDate.Date.ToShortDateString()
            ' The exporter is started and not waited on, so the method returns once it has
            ' launched.
            Process.Start(Preferences.ReportPolygonReportToFusionPath, cmd)

        Catch ex As Exception
            MsgBox("Export failed!")
        End Try

    End Sub

    ''' <summary>
    ''' The version path puts ".n" before the C3D extension, where n is the 1-based number from the
    ''' Tag. n - 1 indexes the version names. Because of OrElse, the overwrite question is asked
    ''' only when that version file already exists.
    ''' </summary>
    Private Sub HandleSaveVersionClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim selItem As ListViewEntry = NodeListView.SelectedItems(0).Tag
            Dim Path As String = selItem.GetPath(MapToImageList(EFileExtensions.C3D), False)

            Dim versNum As Integer = sender.Tag
            Dim verspath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Path), System.IO.Path.GetFileNameWithoutExtension(Path) _
            & "." & versNum.ToString & ExtensionsList(EFileExtensions.C3D))
            If Not IO.File.Exists(verspath) OrElse MessageBox.Show("The """ & Preferences.C3DVersionStrings(versNum - 1) & """ version already exists. Overwrite?", "Version Exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                My.Computer.FileSystem.CopyFile(Path, verspath, True)
            End If


        Catch ex As Exception
            MessageBox.Show("Error saving version: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the chosen version over the main C3D file. OverwriteWarning is shown with a 0-based
    ''' index, and only when the main file exists. If the version file is missing, CopyFile throws
    ''' and the message box reports it.
    ''' </summary>
    Private Sub HandleRestoreC3D(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim selItem As ListViewEntry = NodeListView.SelectedItems(0).Tag
            Dim Path As String = selItem.GetPath(MapToImageList(EFileExtensions.C3D), False)

            Dim versNum As Integer = sender.Tag
            Dim verspath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Path), System.IO.Path.GetFileNameWithoutExtension(Path) _
            & "." & versNum.ToString & ExtensionsList(EFileExtensions.C3D))
            If IO.File.Exists(Path) Then
                Dim ow As New OverwriteWarning()
                ow.MyVersionIndex = versNum - 1
                If ow.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    My.Computer.FileSystem.CopyFile(verspath, Path, True)
                End If
            Else
                My.Computer.FileSystem.CopyFile(verspath, Path, True)
            End If


        Catch ex As Exception
            MessageBox.Show("Error restoring C3D: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Tries the exact file first. If it is missing, it looks for numbered variants matching
    ''' "&lt;name&gt;.*&lt;ext&gt;", where &lt;ext&gt; is the last extension only, and raises
    ''' EditFile for the first match. If nothing matches, nothing happens.
    ''' </summary>
    Private Sub HandleOpenFileClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim selItem As ListViewEntry = NodeListView.SelectedItems(0).Tag
            Dim sel As EclipseExtension = sender.Tag
            Dim Path As String = selItem.GetPath(-1, False) & sel.ExtensionString
            If IO.File.Exists(Path) Then
                OpenFile(selItem, sel)
            Else
                Dim arr = IO.Directory.GetFiles(System.IO.Path.GetDirectoryName(selItem.GetPath(-1, False)), System.IO.Path.GetFileName(selItem.GetPath(-1, False)) & ".*" & IO.Path.GetExtension(Path))
                For Each f In arr
                    RaiseEvent EditFile(selItem.GetStereoType, selItem.MyID, f)

                    Exit For
                Next
            End If

        Catch ex As Exception
            MessageBox.Show("Error opening file: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A versioned C3D (Index 1 up to the number of version names) is refused when the host has the
    ''' name checked here, and the Restore Version function is suggested instead. Every other file
    ''' goes to the host through EditFile.
    ''' </summary>
    Private Sub OpenFile(ByRef lve As ListViewEntry, ByRef ext As EclipseExtension)
        Try

            If ext.Extension = EFileExtensions.C3D AndAlso ext.Index >= 1 AndAlso ext.Index <= Preferences.C3DVersionStrings.Length AndAlso AsmHostApplicationName = "NEXUS" Then
                MessageBox.Show("A Versioned C3D file cannot be opened directly in Nexus." & vbNewLine &
                "Please use the Restore Version function from the shortcut menu.", "Cannot open file", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else
                RaiseEvent EditFile(lve.GetStereoType, lve.MyID, lve.GetPath(-1, False) & ext.ExtensionString)
            End If

        Catch ex As Exception
            MessageBox.Show("Error opening file: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' If the exact file exists, it alone is deleted after a confirmation. Otherwise one
    ''' confirmation deletes every numbered variant matching "&lt;name&gt;.*&lt;ext&gt;". Deleted
    ''' files go to the Recycle Bin, and dialogs appear only for errors.
    ''' </summary>
    Private Sub HandleDeleteFileClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim selItem As ListViewEntry = NodeListView.SelectedItems(0).Tag
            Dim sel As EclipseExtension = sender.Tag
            Dim Path As String = selItem.GetPath(-1, False) & sel.ExtensionString
            If IO.File.Exists(Path) Then
                If MsgBox("This will delete the file " & System.IO.Path.GetFileName(Path) & ". Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    My.Computer.FileSystem.DeleteFile(Path, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                End If
            Else
                If MsgBox("This will delete all files with extension """ & System.IO.Path.GetExtension(Path) & """ belonging to the trial with the name """ & System.IO.Path.GetFileNameWithoutExtension(Path) & """" & vbNewLine & "Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim arr = IO.Directory.GetFiles(System.IO.Path.GetDirectoryName(selItem.GetPath(-1, False)), System.IO.Path.GetFileName(selItem.GetPath(-1, False)) & ".*" & IO.Path.GetExtension(Path))
                    For Each f In arr
                        My.Computer.FileSystem.DeleteFile(f, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    Next
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Error deleting file: " & ex.Message)
        End Try

    End Sub

End Class
