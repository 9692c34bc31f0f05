' Navigation for the browser control. SetCurrentFolder trims the requested path up to a folder
' that exists and records history. It then rebuilds the current entry list with
' UpdateCurrentNodes, the folder tree with UpdateTreeView and UpdateTreeNode, and the database
' list box, in that order. UpdateCurrentNodes builds the chain of entries from the folder up to
' its drive root, picks the deepest one as AsmActiveNode, lists subfolders and files, carries
' marked entries over, and raises NewActiveNode. When AsmReadFusionXMLFile is set, it first runs
' ReadValnebexXMLFile, which creates classification, patient and session folders from an XML file
' and then navigates to the session folder. State shared across these methods includes
' AsmCurrentFolder, AsmCurrentNodes, AsmActiveNode, the two history lists and MyProgress.
Imports System.Runtime.InteropServices
Imports GlobalUtilities.Utils


Partial Public Class Browser
    Inherits System.Windows.Forms.UserControl

#Region "Current Folder Methods"

    ''' <summary>
    ''' Changes the browsed folder and refreshes every view of it. The filter box is emptied first,
    ''' so the new listing starts unfiltered.
    ''' </summary>
    Private Sub SetCurrentFolder(ByVal folder As String, Optional ByVal bAddToHistory As Boolean = True, Optional ByVal bForceUpdate As Boolean = False)

        AsmTimer = New ClockTimer
        FilterTB.Text = ""

        ' Climbs until a folder exists, e.g. C:\Db\Gone\Sub becomes C:\Db when only C:\Db exists.
        ' It stops at the drive root even if the root itself does not exist.
        While Not System.IO.Directory.Exists(folder)
            If folder = System.IO.Path.GetPathRoot(folder) Then
                Exit While
            Else
                folder = System.IO.Path.GetDirectoryName(folder)
            End If
        End While

        ' bForceUpdate lets a caller refresh the folder that is already current, as
        ' ReadValnebexXMLFile does after it creates folders.
        If folder = AsmCurrentFolder AndAlso Not bForceUpdate Then
            Exit Sub
        End If

        ' The previous folder goes to the front of the back list, and the forward list is emptied
        ' because a new branch of navigation starts. On the first call AsmCurrentFolder is empty
        ' and nothing is pushed.
        If bAddToHistory AndAlso AsmCurrentFolder <> "" Then
            AsmGoBackHistory.Insert(0, AsmCurrentFolder)
            AsmGoForwardsHistory.Clear()
            SetGoBackFwdEnabled()
        End If

        AsmCurrentFolder = folder
        Preferences.SaveGlobalSettings()

        AsmTimer.Mark("SetCurrentFolder() after SavePreferences()")

        ' UpdateCurrentNodes must run before UpdateTreeView, because it sets AsmActiveNode, whose
        ' root the tree update starts from.
        UpdateCurrentNodes(AsmCurrentFolder)

        AsmTimer.Mark("SetCurrentFolder() after UpdateCurrentNodes()")

        UpdateTreeView()

        AsmTimer.Mark("SetCurrentFolder() after UpdateTreeView()")

        UpdateSelectedDBListBox()

        AsmTimer.Mark("SetCurrentFolder() after UpdateSelectedDBListBox()")
    End Sub

    Private Sub UpdateTreeView()

        ' The tree is only kept current while its panel is shown. With no active node, Nothing
        ' makes UpdateTreeNode rebuild from the drive list.
        If Not MainViewSplitContainer.Panel1Collapsed Then
            UpdateTreeNode(If(AsmActiveNode Is Nothing, Nothing, AsmActiveNode.GetRoot), FolderTreeView.Nodes)
        End If
    End Sub

    ''' <summary>
    ''' Syncs one level of tree nodes with the subfolders of lve, then recurses only into the child
    ''' on the path to AsmCurrentFolder, so the tree opens exactly one branch.
    ''' </summary>
    Private Sub UpdateTreeNode(lve As ListViewEntry, ByRef nodes As TreeNodeCollection)

        ' MyUpdatingTreeNode is set while tnBranch.Expand runs below, so any call that arrives
        ' during that expansion returns at once instead of rebuilding the tree again.
        If MyUpdatingTreeNode Then
            Exit Sub
        End If

        ' With no entry, it first looks for an existing top-level node that is the root of the
        ' current folder and descends into it. Only if none matches is the whole drive level
        ' rebuilt.
        If lve Is Nothing Then
            For Each tn As TreeNode In nodes
                lve = CType(tn.Tag, ListViewEntry)
                If lve.IsRootOf(AsmCurrentFolder) Then
                    UpdateTreeNode(lve, tn.Nodes)
                    Exit Sub
                End If
            Next

            ' We get here if the current folder being browsed IS NOT (CANNOT BE) 
            ' the root of a Drive Entry.  Start the treeview @ the drive leve.
            FolderTreeView.BeginUpdate()
            nodes.Clear()
            For Each drive As System.IO.DriveInfo In My.Computer.FileSystem.Drives

                ' SKIP cd/dvd drives that do not have a disk inserted
                If Not System.IO.Directory.Exists(drive.RootDirectory.FullName) Then
                    Continue For
                End If

                Dim shell_fi As New SHFILEINFO
                ' Drive icons are keyed by the handle's string form, and each key is added to the
                ' image list only once.
                SHGetFileInfo(drive.Name, 0, shell_fi, Marshal.SizeOf(shell_fi), SHGFI_ICON Or SHGFI_SMALLICON)

                If NodeSymbols.Images.Keys.IndexOf(shell_fi.hIcon.ToString) < 0 Then
                    NodeSymbols.Images.Add(shell_fi.hIcon.ToString, Icon.FromHandle(shell_fi.hIcon).ToBitmap)
                End If

                Dim tn As TreeNode = New System.Windows.Forms.TreeNode(drive.Name)

                tn.ImageKey = shell_fi.hIcon.ToString
                tn.SelectedImageKey = tn.ImageKey

                ' A drive whose entry cannot be built is left out of the tree.
                Try
                    lve = New FolderEntry(drive.RootDirectory.Name, False, Nothing)
                Catch ex As Exception
                    Continue For
                End Try

                tn.Tag = lve

                Try
                    ' The drive holding the current folder is added, filled recursively and
                    ' expanded. Other drives get one empty placeholder child when they have
                    ' subfolders, so they show an expand mark without being scanned. A drive that
                    ' throws here is silently left out.
                    If System.IO.Path.GetPathRoot(AsmCurrentFolder) = drive.RootDirectory.Name Then

                        nodes.Add(tn)
                        UpdateTreeNode(lve, tn.Nodes)
                        tn.Expand()
                        Continue For

                    ElseIf System.IO.Directory.Exists(drive.RootDirectory.Name) Then

                        ' Only add current folders that have sub-directories, to make
                        ' the drop down found golbally dropdown a little shorter.
                        Dim nDirs As Integer = Linq.Enumerable.Count(System.IO.Directory.GetDirectories(drive.RootDirectory.Name))

                        If nDirs > 0 Then
                            tn.Nodes.Add("")
                        End If

                        nodes.Add(tn)

                    End If
                Catch ex As Exception

                End Try
            Next

            FolderTreeView.EndUpdate()

            Exit Sub
        End If

        ' Get list of sub-directories in current folder
        FolderTreeView.ImageList = NodeSymbols

        ' Merges the existing child nodes with the real subfolder list. Kept paths are blanked in
        ' astrSubDirs, so the second loop adds only new folders. For example, nodes A,B against
        ' folders A,C remove B, keep A, blank A to give ["",C], and then add C.
        Try

            Dim astrSubDirs As String() = System.IO.Directory.GetDirectories(lve.GetPath(-1, False))

            Dim tnBranch As TreeNode = Nothing
            Dim tnSelectAfterUpdate As TreeNode = Nothing

            ' Remove any TreeNodes in the list that are not in astrSubDirs info
            For kk As Integer = nodes.Count - 1 To 0 Step -1
                Dim entry As ListViewEntry = TryCast(nodes(kk).Tag, ListViewEntry)
                If entry Is Nothing Then
                    ' remove the entry
                    nodes.RemoveAt(kk)
                Else
                    ' Remove FolderEntry 
                    Dim subDirIndex As Integer = Array.IndexOf(astrSubDirs, entry.GetPath(-1, False))
                    If subDirIndex < 0 Then
                        nodes.RemoveAt(kk) ' remove FolderEntry from the nodes list because its not in the list of subfolders
                    Else

                        ' tnBranch is the child that contains the current folder.
                        ' tnSelectAfterUpdate is set only when the child is the current folder
                        ' itself.
                        If IsInFolder(AsmCurrentFolder, astrSubDirs(subDirIndex)) Then
                            ' Keep track of the new Currently Selected FolderEntry
                            tnBranch = nodes(kk)

                            If AsmCurrentFolder = astrSubDirs(subDirIndex) Then
                                ' keep track of node that needs to be selected when update the treeview is finished
                                tnSelectAfterUpdate = nodes(kk)
                            End If
                        End If

                        astrSubDirs(subDirIndex) = ""
                    End If
                End If
            Next

            ' The progress bar is only shown for more than 100 subfolders.
            If astrSubDirs.Length > 100 Then
                MyProgress.Minimum = 0
                MyProgress.Maximum = astrSubDirs.Length
                MyProgress.Value = 0
                MyProgress.Visible = True
            End If

            For Each strSubDir As String In astrSubDirs

                If MyProgress.Visible Then
                    MyProgress.Value += 1
                End If

                ' Skips paths blanked by the merge above and folders carrying the System
                ' attribute.
                If String.IsNullOrEmpty(strSubDir) _
                        OrElse (My.Computer.FileSystem.GetDirectoryInfo(strSubDir).Attributes And IO.FileAttributes.System) Then
                    Continue For
                End If

                Dim pe As FolderEntry

                ' A subfolder whose entry constructor throws gets no node.
                Try
                    pe = New FolderEntry(strSubDir, False, lve)
                Catch ex As Exception
                    Continue For
                End Try

                Dim tn As New TreeNode()
                tn.Tag = pe

                tn.Text = System.IO.Path.GetFileName(strSubDir)
                tn.ImageIndex = pe.GetNodeType()
                tn.SelectedImageIndex = pe.GetNodeType()

                ' If listing the subfolder's own children throws, e.g. on denied access, the node
                ' is not added at all.
                Try
                    If System.IO.Directory.GetDirectories(strSubDir).Count > 0 Then
                        tn.Nodes.Add("")
                    End If
                    nodes.Add(tn)
                Catch ex As Exception
                End Try

                If IsInFolder(AsmCurrentFolder, strSubDir) Then
                    tnBranch = tn
                    If AsmCurrentFolder = strSubDir Then
                        tnSelectAfterUpdate = tn
                    End If
                End If
            Next

            If MyProgress.Visible Then
                MyProgress.Visible = False
            End If

            ' Recursion follows only the branch toward the current folder. The guard flag is
            ' raised just around Expand.
            If tnBranch IsNot Nothing Then

                UpdateTreeNode(CType(tnBranch.Tag, ListViewEntry), tnBranch.Nodes)
                MyUpdatingTreeNode = True
                tnBranch.Expand()
                MyUpdatingTreeNode = False

                If tnSelectAfterUpdate IsNot Nothing Then
                    FolderTreeView.SelectedNode = tnSelectAfterUpdate
                End If
            End If
        Catch ex As Exception
            ' On any error the progress bar is hidden, and the tree may be left partly updated.
            MyProgress.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the registered database whose ENF path matches the first database-type entry in
    ''' AsmCurrentNodes, or Nothing when no entry or registration matches.
    ''' </summary>
    Private Function GetCurrentDB() As Preferences.EclipseDatabase

        For Each lve As ListViewEntry In AsmCurrentNodes
            If lve.GetNodeType() = ENodeTypes.EEclipseDatabase Then
                For Each database As Preferences.EclipseDatabase In Preferences.RegisteredEclipseDatabases
                    If database.ENFPath = lve.GetENFPath() Then
                        Return database
                    End If
                Next
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds AsmCurrentNodes for folder p and the current folder. bUpdateList False skips the
    ''' list view refresh, as the nested calls from ReadValnebexXMLFile do.
    ''' </summary>
    Private Sub UpdateCurrentNodes(p As String, Optional bUpdateList As Boolean = True)
        Try
            ' Marked entries and the active entry's ENF path are saved before the list is cleared,
            ' so both can be restored after the rescan.
            Dim lstMarkedNodes As New List(Of ListViewEntry)

            For Each mlve As ListViewEntry In AsmCurrentNodes
                If mlve.MyIsMarked Then
                    lstMarkedNodes.Add(mlve)
                End If
            Next
            Dim strActiveENFPath As String = If(AsmActiveNode Is Nothing, "", AsmActiveNode.GetENFPath())

            AsmCurrentNodes.Clear()
            AsmActiveNode = Nothing

            ' If no ancestor up to the root exists, the method returns with an empty list and no
            ' active node.
            Do Until IO.Directory.Exists(p)
                If IO.Path.GetPathRoot(p) = p Then
                    Exit Sub
                Else
                    p = IO.Path.GetDirectoryName(p)
                End If
            Loop

            Dim lve As ListViewEntry, Prev As ListViewEntry = Nothing
            PathButton.Clear()

            ' Walks from p up to its root, adding one entry per level. For C:\Db\Class\Pat the
            ' order is Pat, Class, Db, C:\. The first non-null entry, i.e. the deepest folder,
            ' becomes active. Each entry's MyParentNode is set to the next one up. The loop exits
            ' at the root before linking.
            Do Until Not IO.Directory.Exists(p)
                lve = AddFolderEntry(p, False, Nothing)

                If lve IsNot Nothing Then

                    If lve.GetNodeType <> ENodeTypes.EUnknownNode Then
                        PathButton.InsertItem(lve)
                    End If

                    If AsmActiveNode Is Nothing Then

                        AsmActiveNode = lve

                        ' A database folder not yet registered is registered and saved at once.
                        If AsmActiveNode.GetNodeType = ENodeTypes.EEclipseDatabase AndAlso Preferences.EclipseDatabase.Find(lve.GetENFPath) Is Nothing Then

                            Preferences.RegisteredEclipseDatabases.Add(New Preferences.EclipseDatabase(lve.GetENFPath()))
                            Preferences.SaveGlobalSettings()
                        End If
                    End If
                    If p = IO.Path.GetPathRoot(p) Then
                        Exit Do
                    End If

                    If Prev IsNot Nothing Then
                        Prev.MyParentNode = lve
                    End If
                    Prev = lve
                End If

                p = IO.Path.GetDirectoryName(p)
            Loop

            Dim db As Preferences.EclipseDatabase = GetCurrentDB()

            ' ColumnLayout is set (global), but used by
            ' ListViewEntryModule.vb WidthManager.  Ugh.
            If db IsNot Nothing Then
                ' The column layout comes from the current database's scheme, or "Default" when
                ' there is none.
                Preferences.EclipseDatabase.InitializeColumnLayout(db.Scheme)
            Else
                Preferences.EclipseDatabase.InitializeColumnLayout("Default")
            End If

            Dim eActive As ENodeTypes = If(AsmActiveNode Is Nothing, ENodeTypes.EUnknownNode, AsmActiveNode.GetNodeType())

            ' Each create button is enabled only when the active entry is the type that can hold
            ' the new item, e.g. patients under a classification.
            PatientClassificationButton.Enabled = (eActive = ENodeTypes.EEclipseDatabase)
            PatientButton.Enabled = (eActive = ENodeTypes.EPatientClassification)
            SessionButton.Enabled = (eActive = ENodeTypes.EPatient)
            PolygonButton.Enabled = ((eActive = ENodeTypes.EPatient) Or (eActive = ENodeTypes.ESession))

            p = AsmActiveNode.GetPath(-1, False)

            ' The flag is cleared before the import runs, because ReadValnebexXMLFile calls
            ' UpdateCurrentNodes itself. Clearing it first stops that nested call from starting a
            ' second import. The import may move to another folder, so the listing then starts
            ' again for the folder that is current after it.
            If AsmReadFusionXMLFile Then
                AsmReadFusionXMLFile = False
                ReadValnebexXMLFile(AsmActiveNode)
                UpdateCurrentNodes(AsmCurrentFolder, bUpdateList)
                Exit Sub
            End If

            ' FileWatcher watches the parent of the active folder, or the folder itself when it is
            ' a drive root. For example, C:\Db\Pat gives C:\Db, and C:\ gives C:\. C3DWatcher
            ' always watches the active folder.
            If IO.Path.GetPathRoot(p).Length < p.Length Then
                FileWatcher.Path = IO.Path.GetDirectoryName(p)
            Else
                FileWatcher.Path = p
            End If

            C3DWatcher.Path = p

            ' Add currently browsed folder contents
            AsmTimer.Mark("Starting folder scan")
            ' The listing reads AsmCurrentFolder rather than the trimmed p. Each subfolder is
            ' added with the active entry as parent, and a failure on one subfolder is ignored.
            Dim astrSubDirs As String() = IO.Directory.GetDirectories(AsmCurrentFolder)
            If astrSubDirs.Length > 100 Then
                MyProgress.Minimum = 0
                MyProgress.Maximum = astrSubDirs.Length
                MyProgress.Visible = True
                MyProgress.Value = 0
                MyProgress.Step = 1
            End If

            For Each strSubDir As String In astrSubDirs
                Try

                    If MyProgress.Visible Then
                        MyProgress.PerformStep()
                    End If

                    lve = AddFolderEntry(strSubDir, True, AsmActiveNode)

                Catch ex As Exception
                End Try
            Next
            If MyProgress.Visible Then
                MyProgress.Visible = False
            End If

            AsmTimer.Mark("Ending folder scan")

            For Each oFD As FastDirectorySearch.FileData In FastDirectorySearch.FastDirectoryEnumerator.EnumerateFiles(AsmCurrentFolder)
                lve = AddFileEntry(oFD.Path, AsmActiveNode)
            Next

            ' A new listing is in the default order and direction, whatever column sort came before.
            ListViewEntry.bSortByDefault = True
            ListViewEntry.bSortAscending = True
            AsmCurrentNodes.Sort()

            ' Goes backwards so RemoveAt is safe. A saved marked entry that compares equal to a
            ' newly listed one transfers its mark and is dropped. The ones left over were not
            ' found here and are appended with MyShowPath set.
            For knMarked As Integer = lstMarkedNodes.Count - 1 To 0 Step -1
                Dim markedNode As ListViewEntry = lstMarkedNodes(knMarked)
                Dim listedNode As ListViewEntry = AsmCurrentNodes.Find(Function(x) x.CompareTo(markedNode) = 0)
                If listedNode IsNot Nothing Then
                    lstMarkedNodes.RemoveAt(knMarked)
                    listedNode.MyIsMarked = True
                End If
            Next

            For Each uln As ListViewEntry In lstMarkedNodes
                uln.MyShowPath = True
                AsmCurrentNodes.Add(uln)
            Next

            ' Prefers a listed entry with the same ENF path whose path is the current folder over
            ' the chain entry chosen earlier.
            If Not String.IsNullOrEmpty(strActiveENFPath) Then
                For Each entry As ListViewEntry In AsmCurrentNodes
                    If entry.GetENFPath() = strActiveENFPath AndAlso
                            entry.GetPath(-1, False) = AsmCurrentFolder Then
                        AsmActiveNode = entry
                        Exit For
                    End If
                Next
            End If
            If bUpdateList Then
                UpdateListView("")
            End If

            ' Before the control is initialized, the event is queued on the message loop with
            ' BeginInvoke instead of being raised now.
            If MyControlIsInitialized Then
                RaiseNewActiveNode()
            Else
                Me.BeginInvoke(New RaiseNewActiveNodeDelegate(AddressOf RaiseNewActiveNode))
            End If

        Catch ex As Exception
            ' Any failure in the rebuild is reported with the trimmed path p.
            MessageBox.Show("Error encountered when updating folder """ & p & """" & vbCrLf & vbCrLf _
                            & "Error: " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RaiseNewActiveNode()
        Try
            ' If AsmActiveNode is Nothing, the resulting exception is caught and shown as a
            ' message box.
            RaiseEvent NewActiveNode(AsmActiveNode.MyID, AsmActiveNode.GetStereoType(), AsmActiveNode.GetPath(-1, True))
        Catch ex As Exception
            MessageBox.Show("Exception in function RaiseNewActiveNodeEvent(): " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Fusion XML parser"

    ''' <summary>
    ''' Imports patient data from Valnebex.XML. It creates Classification\Patient\Session folders
    ''' under the database that encloses activeNode, stores patient fields in the patient's ENF,
    ''' copies a model template, writes a measurements file, and finally opens the session folder.
    ''' activeNode is ByRef and is moved up to the database entry.
    ''' </summary>
    Private Sub ReadValnebexXMLFile(ByRef activeNode As ListViewEntry)
        Dim strFirst As String,
            strLast As String,
            strClass As String,
            strVST As String,
            dtBirthDate As Date
        Try
            ' Read VALNEBEX.XML file for patient + session info
            Dim rootNode As XDocument

            ' Test to see if the XML file exists inside the %publicdocuments% folder
            If IO.File.Exists(IO.Path.Combine(Preferences.FusionXMLFileFolder, "Valnebex.XML")) Then

                rootNode = XDocument.Load(IO.Path.Combine(Preferences.FusionXMLFileFolder, "Valnebex.XML"))

                ' Second, if we didn't find it there, then try to find it in the root of the session folder
            ElseIf IO.File.Exists(IO.Path.Combine(activeNode.GetPath(-1, False), "Valnebex.XML")) Then

                rootNode = XDocument.Load(IO.Path.Combine(activeNode.GetPath(-1, False), "Valnebex.XML"))

            Else
                Exit Try
            End If

            ' Reads the children of every personaldata element. The birth date needs integer year,
            ' month and day attributes, and a missing or bad one throws and ends the import with a
            ' message.
            For Each eNode As XElement In rootNode.Descendants(XName.Get("personaldata", "")).Nodes()

                Select Case eNode.Name
                    Case XName.Get("first")
                        strFirst = eNode.Value

                    Case XName.Get("last")
                        strLast = eNode.Value

                    Case XName.Get("dateofbirth")
                        dtBirthDate = New Date(Integer.Parse(eNode.@year),
                                                  Integer.Parse(eNode.@month),
                                                  Integer.Parse(eNode.@day))

                    Case XName.Get("patientclassification")
                        strClass = eNode.Value

                    Case XName.Get("vstfile")
                        strVST = eNode.Value

                    Case XName.Get("subjectmeasurements")
                        For Each xnMeas As XElement In eNode.Nodes()
                            Call AddElementToList(xnMeas)
                        Next

                End Select
            Next

            ' A classification and both name parts are required to go on. A missing template name
            ' only warns, and the folders are still created.
            If strClass Is Nothing Then
                MsgBox("The Fusion-generated XML file does not contain a Patient Classification")
                Exit Try
            End If

            If strFirst Is Nothing OrElse strLast Is Nothing Then
                MsgBox("The Fusion-generated XML file does not contain full Patient name")
                Exit Try
            End If

            If strVST Is Nothing Then
                MsgBox("The Fusion-generated XML file does not reference a Kinematic Model")
            End If

            ' Add folders for Patient Classification\FirstLast
            Dim strNameString As String = GetPatientNameString(strFirst, strLast, dtBirthDate)
            ' Climbs parent links to the enclosing database entry. Without one the import stops
            ' without a message.
            While activeNode IsNot Nothing AndAlso
                    activeNode.GetNodeType() <> ENodeTypes.EEclipseDatabase
                activeNode = activeNode.MyParentNode
            End While

            If activeNode Is Nothing Then
                Exit Try
            End If

            ' Now make any missing directories between Eclipse Database and the Subject name
            Dim strPath As String = activeNode.GetPath(-1, False)


            ' Each level is created only if missing. The nested UpdateCurrentNodes calls skip the
            ' list refresh, and they cannot restart the import because the flag was cleared
            ' beforehand.
            strPath = IO.Path.Combine(strPath, strClass)
            If Not IO.Directory.Exists(strPath) Then
                CreateFolderNode(strPath, ENodeTypes.EPatientClassification)
            End If

            ' Update the browser pane to show this new patient classification
            UpdateCurrentNodes(strPath, False)

            strPath = IO.Path.Combine(strPath, strNameString)
            If Not IO.Directory.Exists(strPath) Then
                CreateFolderNode(strPath, ENodeTypes.EPatient)
            End If

            ' Update the browser pane to show this new patient folder
            UpdateCurrentNodes(strPath, False)

            ' Now find the newly created patient folder and set its DOB
            For Each patientEntry As ListViewEntry In AsmCurrentNodes
                If patientEntry.Name = strNameString Then
                    ' we found the newly created patient
                    For Each eRootInfo As XElement In rootNode.Descendants(XName.Get("personaldata", "")).Nodes()
                        Select Case eRootInfo.Name
                            Case XName.Get("dateofbirth")

                            Case XName.Get("patientclassification")

                            Case XName.Get("subjectmeasurements")
                                ' do nothing

                            Case Else
                                patientEntry.SetENFEntry(patientEntry.GetStereoType() & "_INFO",
                                                   eRootInfo.Name.ToString(),
                                                   eRootInfo.Value)

                        End Select
                    Next

                    patientEntry.SetENFEntry(patientEntry.GetStereoType() & "_INFO",
                                       "dateofbirth",
                                       dtBirthDate.ToShortDateString)

                    patientEntry.SaveENF()
                    Exit For
                End If
            Next

            ' Now make the session directory below the Subject folder

            strPath = IO.Path.Combine(strPath, GetSessionNameString())
            If Not IO.Directory.Exists(strPath) Then
                CreateFolderNode(strPath, ENodeTypes.ESession)
            End If

            ' Searches for the template in three places in order. First Nexus2.x\ModelTemplates
            ' under public documents, then Valnebex\Nexus\ModelTemplates under common application
            ' data, then the same under Program Files. If none exists, nothing is copied.
            If Not strVST Is Nothing Then

                Dim strVSTTemplate As String
                Dim strMPFile As String
                ' Find the VST file, and copy it to the session direct
                ' Get path to "%PublicDocuments%\
                strVSTTemplate = GetPublicDocumentsFolder(False)

                ' Now append the information to get the generic directory
                strVSTTemplate = IO.Path.Combine(strVSTTemplate, "Nexus2.x")
                strVSTTemplate = IO.Path.Combine(strVSTTemplate, "ModelTemplates")
                strVSTTemplate = IO.Path.Combine(strVSTTemplate, strVST & ".VST")

                'First try to find the VST file inside the %PublicDocuments%
                If Not IO.File.Exists(strVSTTemplate) Then
                    strVSTTemplate = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

                    strVSTTemplate = IO.Path.Combine(strVSTTemplate, "Valnebex")
                    strVSTTemplate = IO.Path.Combine(strVSTTemplate, "Nexus")
                    strVSTTemplate = IO.Path.Combine(strVSTTemplate, "ModelTemplates")
                    strVSTTemplate = IO.Path.Combine(strVSTTemplate, strVST & ".VST")
                    'Otherwise fall back to the Program Files folder
                    If Not IO.File.Exists(strVSTTemplate) Then
                        strVSTTemplate = My.Computer.FileSystem.SpecialDirectories.ProgramFiles
                        strVSTTemplate = IO.Path.Combine(strVSTTemplate, "Valnebex")
                        strVSTTemplate = IO.Path.Combine(strVSTTemplate, "Nexus")
                        strVSTTemplate = IO.Path.Combine(strVSTTemplate, "ModelTemplates")
                        strVSTTemplate = IO.Path.Combine(strVSTTemplate, strVST & ".VST")
                    End If
                End If

                ' We have found the VST file, now copy it to the target location
                If IO.File.Exists(strVSTTemplate) Then

                    ' Copy the VST file
                    strVST = IO.Path.Combine(strPath, strFirst & " " & strLast & ExtensionsList(EFileExtensions.VSK))
                    strMPFile = IO.Path.Combine(strPath, strFirst & " " & strLast & ExtensionsList(EFileExtensions.MP))

                    If Not IO.File.Exists(strVST) Then
                        IO.File.Copy(strVSTTemplate, strVST, True)
                    End If

                    ' Inject the latest test's subject measurements into the text file
                    If Not IO.File.Exists(strMPFile) Then
                        Dim fs As IO.StreamWriter = Nothing
                        Try
                            ' Writes one Name=Value line per subject measurement. A write error
                            ' closes the file and shows the message, without stopping the import.
                            fs = IO.File.CreateText(strMPFile)
                            For Each meas As SubjectMeasurement In subjectMeasurements
                                fs.WriteLine(meas.Name & "=" & meas.ValueGeneral())
                            Next

                            fs.Close()
                        Catch ex As Exception
                            If fs IsNot Nothing Then fs.Close()
                            MsgBox(ex.Message)
                        End Try
                    End If
                End If
            End If

            ' Opens the session folder without a history entry, forced so the view refreshes even
            ' if it is already current.
            SetCurrentFolder(strPath, False, True)

        Catch ex As Exception
            ' Any unhandled error ends the import with its message, leaving any folders already
            ' created in place.
            MsgBox(ex.Message)
        End Try

    End Sub
#End Region

End Class
