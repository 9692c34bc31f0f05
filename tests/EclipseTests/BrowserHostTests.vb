Imports System.IO
Imports System.Windows.Forms
Imports GlobalUtilities
Imports EclipseBrowser

' Run alone: the Browser's node list, active node and settings are shared by the whole assembly.
<CollectionDefinition("BrowserHost", DisableParallelization:=True)>
Public Class BrowserHostCollection
End Class

' The Browser as a host drives it: placed in a shown form (OnLoad runs Initialize), then called through its public
' methods on a database the test makes: Gait/Pat/S1 holds the trials Walk08 and Walk09 (made on the 8th and 9th).
<Collection("BrowserHost")>
Public Class BrowserHostTests : Implements IDisposable
    Private ReadOnly Db As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Gait")).FullName
    Private ReadOnly Sess As String = Path.Combine(Db, "Pat", "S1")
    Private ReadOnly Host As New Form
    Private ReadOnly B As Browser
    ' Initialize keeps its settings in ~/Valnebex/Eclipse: they are put back afterwards.
    Private ReadOnly Settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Valnebex", "Eclipse", "RegisteredEclipseDatabases.xml")
    Private ReadOnly SavedSettings As String = If(File.Exists(Settings), File.ReadAllText(Settings), Nothing)
    ' Each modal dialog the Browser opens is noted by type, handed to Fill and answered OK.
    Private ReadOnly Dialogs As New List(Of String)
    Private Fill As Action(Of Form)
    Private ReadOnly Answerer As New Timer With {.Interval = 100}

    Public Sub New()
        Enf(Path.Combine(Db, "Gait.enf"), "ECLIPSEDATABASE")
        Enf(Path.Combine(Db, "Pat", "Pat.Patient.enf"), "SUBJECT")
        Enf(Path.Combine(Sess, "S1.Session.enf"), "SESSION", "[SESSION_INFO]", "NOTES=barefoot", "FLOOR=wood")
        ' "Visit" is no configured type name: the folder is typed by its TYPE key.
        Enf(Path.Combine(Db, "Pat", "V2", "V2.Visit.enf"), "SESSION")
        For Each t In {"Walk08", "Walk09"}
            Enf(Path.Combine(Sess, t & ".Trial.enf"), "TRIAL", "[TRIAL_INFO]", "DESCRIPTION=slow", "SPEED=1.2",
                "CREATIONDATEANDTIME=2020,1," & t.Substring(5) & ",0,0,0", "[SUBJECT_INFO]", "DESCRIPTION=tall")
            File.WriteAllText(Path.Combine(Sess, t & ".c3d"), "")
        Next
        AddHandler Answerer.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form).Where(Function(d) d.Modal).ToList()
                    Dialogs.Add(f.GetType().Name)
                    Fill?.Invoke(f)
                    f.DialogResult = DialogResult.OK
                Next
            End Sub
        Answerer.Start()
        ' Made once answers come: its constructor reports a failure in a message box.
        B = New Browser
        Host.Controls.Add(B)
        Host.Show()
        Assert.True(B.OpenDatabaseFile(Sess))
    End Sub

    Private Shared Sub Enf(file As String, type As String, ParamArray lines As String())
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllLines(file, {"[Node Information]", "TYPE=" & type}.Concat(lines))
    End Sub

    Private Function Trial(name As String) As Integer
        Return B.FindNodeByName(B.GetActiveNode(), "TRIAL", name, False)
    End Function

    ' Lets the Browser work (its search thread, a program it started) until done says so, 20 seconds at most.
    Private Shared Sub WaitFor(done As Func(Of Boolean))
        Dim until = Now.AddSeconds(20)
        While Not done() AndAlso Now < until
            Application.DoEvents()
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answerer.Dispose()
        Host.Close()
        If SavedSettings Is Nothing Then File.Delete(Settings) Else File.WriteAllText(Settings, SavedSettings)
    End Sub

    <Fact>
    Public Sub OpenedDatabaseAnswersTheHostsQueries()
        Dim w = B.GetNodeIDFromPath(Path.Combine(Sess, "Walk08.Trial.enf"))
        Assert.Equal("TRIAL", B.GetNodeType(w))
        Assert.Equal(Path.Combine(Sess, "Walk08"), B.GetNodePath(w))
        Assert.Equal("1.2", B.GetDiscreteData(w, "TRIAL_INFO", "SPEED"))
        Assert.Equal(Path.Combine(Db, "Gait"), B.GetNodePath(B.GetParentNodeOfType(w, "ECLIPSEDATABASE")))
        Assert.Equal("Walk10", B.GetNextName("TRIAL"))
        B.OpenDatabaseFile(Path.Combine(Db, "Pat"))
        Assert.Equal("SESSION", B.GetNodeType(B.GetNodeIDFromPath(Path.Combine(Db, "Pat", "V2"))))
    End Sub

    <Fact>
    Public Sub CreateNodeMakesTheFoldersAndEnfFiles()
        B.OpenDatabaseFile(Db)
        ' Each new folder node is opened, so it is the parent of the next.
        For Each n In {"PATIENT_CLASSIFICATION", "SUBJECT", "SESSION"}
            B.CreateNode(B.GetActiveNode(), n, n, True)
            Assert.Equal(n, B.GetNodeType(B.GetActiveNode()))
        Next
        Dim s = Path.Combine(Db, "PATIENT_CLASSIFICATION", "SUBJECT", "SESSION")
        Assert.Contains("TYPE=PATIENT_CLASSIFICATION", File.ReadAllText(Path.Combine(Db, "PATIENT_CLASSIFICATION", "PATIENT_CLASSIFICATION.Patient Classification.enf")))
        Assert.Contains("TYPE=SUBJECT", File.ReadAllText(Path.Combine(Db, "PATIENT_CLASSIFICATION", "SUBJECT", "SUBJECT.Patient.enf")))
        Assert.Contains("TYPE=SESSION", File.ReadAllText(Path.Combine(s, "SESSION.Session.enf")))
        Dim t = B.CreateNode(B.GetActiveNode(), "TRIAL", "Walk01", True)
        Assert.Equal(t, B.GetActiveNode())
        Assert.Equal(Path.Combine(s, "SESSION.Session.enf"), B.GetParentNodeENFPath(B.GetENFNodePath(t)))
        Assert.Contains("TYPE=TRIAL", File.ReadAllText(Path.Combine(s, "Walk01.Trial.enf")))
    End Sub

    <Fact>
    Public Sub SetDiscreteDataIsReadBackAndSavedAndMissingValuesComeFromTheSession()
        Dim w = Trial("Walk09")
        B.SetDiscreteData(w, "TRIAL_INFO", "SPEED", "1.5")
        Assert.Equal("1.5", B.GetDiscreteData(w, "TRIAL_INFO", "SPEED"))
        ' The trial's own description stays, and the one of another section stays in its section.
        Assert.Equal("slow", B.GetDiscreteData(w, "TRIAL_INFO", "DESCRIPTION"))
        Assert.Matches("SPEED=1.5\s+\[SUBJECT_INFO\]\s+DESCRIPTION=tall", File.ReadAllText(Path.Combine(Sess, "Walk09.Trial.enf")))
        Assert.Equal("barefoot", B.GetDiscreteData(w, "SESSION_INFO", "NOTES"))
        Assert.Equal("wood", B.GetDiscreteData(w, "SESSION_INFO", "FLOOR"))
        ' A value holding brackets is read back from the file as a value, and the keys after it stay in their section.
        B.SetDiscreteData(w, "TRIAL_INFO", "NOTES", "see [ref]")
        B.OpenDatabaseFile(Sess)
        w = Trial("Walk09")
        Assert.Equal({"see [ref]", "1.5"}, {B.GetDiscreteData(w, "TRIAL_INFO", "NOTES"), B.GetDiscreteData(w, "TRIAL_INFO", "SPEED")})
    End Sub

    <Fact>
    Public Sub MarksWalkTheMarkedTrials()
        Dim w9 = Trial("Walk09")
        B.MarkNode(w9)
        Assert.Equal({w9, 0}, {B.FindNextMarked(0), B.FindNextMarked(w9)})
        ' Marking the session marks every trial in it and lists its nodes anew.
        B.MarkNode(B.GetActiveNode())
        Dim w8 = Trial("Walk08")
        w9 = Trial("Walk09")
        Assert.Equal({w8, w9, 0}, {B.FindNextMarked(0), B.FindNextMarked(w8), B.FindNextMarked(w9)})
    End Sub

    <Fact>
    Public Sub CreateNewDatabaseMakesTheFolderAndEnfFileAndRegistersIt()
        ' A folder beside Gait (the Browser watches the parent of the folder it shows, with its subfolders).
        Dim root = Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(Db), "Databases")).FullName
        B.OpenDatabaseFile(root)
        Fill = Sub(f) DirectCast(f, NewDatabaseDlg).DatabaseNameTextBox.Text = "Clinic"
        B.CreateNewDatabase()
        Dim enfFile = Path.Combine(root, "Clinic", "Clinic.enf")
        Assert.Equal({"NewDatabaseDlg"}, Dialogs)
        Assert.True(File.Exists(enfFile))
        Assert.Equal("ECLIPSEDATABASE", B.GetNodeType(B.GetNodeIDFromPath(Path.Combine(root, "Clinic"))))
        Assert.Contains(enfFile, Preferences.RegisteredEclipseDatabases.Select(Function(d) d.ENFPath))
    End Sub

    <Fact>
    Public Sub HostCallsSwitchTabsSearchResizeAndHide()
        B.Search()
        Assert.Equal(1, B.EclipseTabCtrl.SelectedIndex)
        ' An empty scheme returns every trial of the places to search (the session's trials).
        AsmCurrentSearchScheme = New SearchScheme("All")
        B.StartSearch()
        WaitFor(Function() B.StartSearchBtn.Visible)
        Assert.Equal({"Walk08", "Walk09"}, B.SearchResultsList.Objects.Cast(Of EclipseItem)().Select(Function(i) i.Name).OrderBy(Function(n) n))
        B.Search()
        Assert.Equal(0, B.EclipseTabCtrl.SelectedIndex)
        B.SetSize(10, 20, 110, 220)
        Assert.Equal(New Drawing.Rectangle(10, 20, 100, 200), B.Bounds)
        B.HideControl()
        Assert.False(B.Visible)
        B.ShowControl()
        Assert.True(B.Visible)
    End Sub

    <Fact>
    Public Sub OpeningATrialAsksTheNexusHostToEditItAndOpeningAFolderBrowsesIntoIt()
        Dim edits As New List(Of String)
        AddHandler B.EditNode, Sub(type, id) edits.Add(type & " " & B.GetNodePath(id))
        Try
            B.SetHostApp("NEXUS")
        Catch ex As Exception
            ' Its registry watcher needs WMI, which Mono lacks; the host name is set before.
        End Try
        Try
            Dim w = Trial("Walk08")
            B.ActivateNode(w)
            ' A double click on the trial's name.
            Dim cell = B.NodeListView.SelectedItems(0).SubItems(1).Bounds
            GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(
                B.NodeListView, {New MouseEventArgs(MouseButtons.Left, 2, cell.X + 2, cell.Y + 2, 0)})
            Assert.Equal({"TRIAL " & Path.Combine(Sess, "Walk08")}, edits)
            ' Open on a folder browses into it.
            B.OpenDatabaseFile(Db)
            B.ActivateNode(B.GetNodeIDFromPath(Path.Combine(Db, "Pat")))
            B.MIOpenNode.PerformClick()
            ' The patient is the active node (its path ends in its stem) and its session is listed.
            Assert.Equal(Path.Combine(Db, "Pat", "Pat"), B.GetNodePath(B.GetActiveNode()))
            Assert.Equal("SESSION", B.GetNodeType(B.GetNodeIDFromPath(Sess)))
            Assert.Single(edits)
            Assert.Empty(Dialogs)
        Finally
            AsmHostApplicationName = ""
        End Try
    End Sub

    <Fact>
    Public Sub ExportToFusionCopiesTheVideosAndRunsTheAdapterWithTheSession()
        ' The patient has a global ID; its session 2020-01-09 holds a video the report's data file names.
        Enf(Path.Combine(Db, "Pat", "Pat.Patient.enf"), "SUBJECT", "[SUBJECT_INFO]", "globalid=G""7")
        Dim session = Path.Combine(Db, "Pat", "2020-01-09")
        Dim report = Path.Combine(session, "R1")
        Enf(Path.Combine(session, "2020-01-09.Session.enf"), "SESSION")
        Enf(Path.Combine(report, "R1.Report.enf"), "REPORT")
        File.WriteAllText(Path.Combine(session, "walk.avi"), "video")
        File.WriteAllText(Path.Combine(report, "R1.dat"), "x" & vbNullChar & "C:\videos\walk.avi" & vbNullChar & "y")
        ' The adapter stand-in is found in the working folder; it records its arguments.
        Dim record = Path.Combine(session, "adapter.txt")
        Dim cwd = Environment.CurrentDirectory
        Environment.CurrentDirectory = Path.GetDirectoryName(GetType(BrowserHostTests).Assembly.Location)
        Environment.SetEnvironmentVariable("FUSION_ADAPTER_RECORD", record)
        Try
            Preferences.InitializeGlobalSettings()
            B.OpenDatabaseFile(session)
            B.ActivateNode(B.GetNodeIDFromPath(report))
            ' A right click on the report fills the shortcut menu.
            GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(
                B.NodeListView, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
            B.ShortcutMenu.Close()
            B.MIExportNode.DropDownItems(0).PerformClick()
            WaitFor(Function() File.Exists(record) AndAlso File.ReadAllText(record).EndsWith(vbLf))
            Assert.Equal({"-personid=G""7" & vbTab & "-outputfolder=" & report & vbTab & "-sessiondate=" & New Date(2020, 1, 9).ToShortDateString()}, File.ReadAllLines(record))
            Assert.Equal("video", File.ReadAllText(Path.Combine(report, "walk.avi")))
            Assert.Empty(Dialogs)
        Finally
            Environment.CurrentDirectory = cwd
            Environment.SetEnvironmentVariable("FUSION_ADAPTER_RECORD", Nothing)
            Preferences.ReportPolygonReportToFusionPath = ""
        End Try
    End Sub

    <Fact>
    Public Sub FirstLoadImportsTheFusionPatientIntoTodaysSession()
        ' Fusion's file (in the Fusion folder of the settings) names the database, the patient and a subject template.
        Dim fusion = Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(Db), "Fusion")).FullName
        Dim xml = <fusion><personaldata><databasepath><%= Db %></databasepath><first>John</first><last>Smith</last>
                      <dateofbirth year="1980" month="3" day="7"/><patientclassification>Stroke</patientclassification>
                      <globalid>G-7</globalid><vstfile>EclipseTestsTemplate</vstfile>
                      <subjectmeasurements><m name="Shoe Size" value="42.5"/></subjectmeasurements></personaldata></fusion>
        xml.Save(Path.Combine(fusion, "Valnebex.XML"))
        File.WriteAllText(Settings, <EclipseGlobalSettings FusionFile=<%= fusion %>/>.ToString())
        Dim template = Path.Combine(Directory.CreateDirectory(Path.Combine(Utils.GetPublicDocumentsFolder(False), "Nexus2.x", "ModelTemplates")).FullName, "EclipseTestsTemplate.VST")
        File.WriteAllText(template, "template")
        ' A first load of the program: only that imports, and nothing is imported yet.
        AsmReadFusionXMLFile = True
        subjectMeasurements.Clear()
        Dim h As New Form, b2 As New Browser
        h.Controls.Add(b2)
        Try
            h.Show()
            Dim session = Path.Combine(Db, "Stroke", "Smith, John (1980-03-07)", Now.ToString("yyyy-MM-dd"))
            Assert.Equal(Path.Combine(session, Path.GetFileName(session)), b2.GetNodePath(b2.GetActiveNode()))
            Assert.Equal("SESSION", b2.GetNodeType(b2.GetActiveNode()))
            Assert.NotEqual(0, b2.GetParentNodeOfType(b2.GetActiveNode(), "PATIENT_CLASSIFICATION"))
            Dim patient = b2.GetParentNodeOfType(b2.GetActiveNode(), "SUBJECT")
            Assert.Equal({"G-7", New Date(1980, 3, 7).ToShortDateString()}, {b2.GetDiscreteData(patient, "SUBJECT_INFO", "globalid"), b2.GetDiscreteData(patient, "SUBJECT_INFO", "dateofbirth")})
            ' The template and the measurements (a name the map file leaves as it is) go beside the session.
            Assert.Equal("template", File.ReadAllText(Path.Combine(session, "John Smith.vsk")))
            Assert.Equal({"$Shoe Size=42.5"}, File.ReadAllLines(Path.Combine(session, "John Smith.mp")))
            ' The Browser watches the session it shows.
            Assert.Equal(session, b2.C3DWatcher.Path)
            Assert.Empty(Dialogs)
        Finally
            h.Close()
            File.Delete(template)
            AsmFoundFusionDatabase = False
        End Try
    End Sub
End Class
