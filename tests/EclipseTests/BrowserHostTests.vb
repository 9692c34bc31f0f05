Imports System.IO
Imports System.Windows.Forms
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
    Private ReadOnly B As New Browser
    ' Initialize keeps its settings in ~/Valnebex/Eclipse: they are put back afterwards.
    Private ReadOnly Settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Valnebex", "Eclipse", "RegisteredEclipseDatabases.xml")
    Private ReadOnly SavedSettings As String = If(File.Exists(Settings), File.ReadAllText(Settings), Nothing)

    Public Sub New()
        Enf(Path.Combine(Db, "Gait.enf"), "ECLIPSEDATABASE")
        Enf(Path.Combine(Db, "Pat", "Pat.Patient.enf"), "SUBJECT")
        Enf(Path.Combine(Sess, "S1.Session.enf"), "SESSION", "[SESSION_INFO]", "NOTES=barefoot")
        ' "Visit" is no configured type name: the folder is typed by its TYPE key.
        Enf(Path.Combine(Db, "Pat", "V2", "V2.Visit.enf"), "SESSION")
        For Each t In {"Walk08", "Walk09"}
            Enf(Path.Combine(Sess, t & ".Trial.enf"), "TRIAL", "[TRIAL_INFO]", "DESCRIPTION=slow", "SPEED=1.2",
                "CREATIONDATEANDTIME=2020,1," & t.Substring(5) & ",0,0,0", "[SUBJECT_INFO]", "DESCRIPTION=tall")
            File.WriteAllText(Path.Combine(Sess, t & ".c3d"), "")
        Next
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

    Public Sub Dispose() Implements IDisposable.Dispose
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
End Class
