Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports GlobalUtilities
Imports EclipseBrowser

' Run alone: the search counts, the current scheme and the scheme folder are shared by the whole assembly.
<CollectionDefinition("Search", DisableParallelization:=True)>
Public Class SearchCollection
End Class

<Collection("Search")>
Public Class SearchTests : Implements IDisposable
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Gait", "Pat", "S1")).FullName
    Private ReadOnly Pat As String = Path.GetDirectoryName(Dir)
    ' The Browser in a shown form (OnLoad runs Initialize); the settings it saves in ~/Valnebex/Eclipse are put back afterwards.
    Private ReadOnly Host As New Form
    Private ReadOnly B As New Browser
    Private ReadOnly Settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Valnebex", "Eclipse", "RegisteredEclipseDatabases.xml")
    Private ReadOnly SavedSettings As String = If(File.Exists(Settings), File.ReadAllText(Settings), Nothing)

    ' The session Gait/Pat/S1: John weighs 70 kg, Jane 55. Each trial's LKneeAngles X rises by s per frame (11 frames at 100 Hz),
    ' so between the left foot contacts at 0.015, 0.055 and 0.095 s the two cycles peak at 50s and 90s.
    Public Sub New()
        File.WriteAllText(Path.Combine(Dir, "John.mp"), "$Bodymass=70")
        File.WriteAllText(Path.Combine(Dir, "Jane.mp"), "$Bodymass=55")
        Dim contacts = {("Left", "Foot Strike", 0.015F), ("Left", "Foot Strike", 0.055F), ("Left", "Foot Strike", 0.095F)}
        For Each t In {("A", "Walk barefoot", "John", 1.0F), ("B", "Walk shoes", "John", 0.5F), ("C", "Walk barefoot", "Jane", 1.0F),
                       ("D", "Walk barefoot", "John", 0.5F), ("E", "Static barefoot", "John", 1.0F)}
            File.WriteAllText(Path.Combine(Dir, t.Item1 & ".Trial.enf"), $"[TRIAL_INFO]{vbLf}DESCRIPTION={t.Item2}{vbLf}SUBJECTS={t.Item3}{vbLf}")
            Dim x(10, 2) As Single
            For i = 0 To 10 : x(i, 0) = t.Item4 * 10 * i : Next
            WriteC3D(Path.Combine(Dir, t.Item1 & ".c3d"), 100, {("LKneeAngles", x)}, contacts.Where(Function(c) t.Item1 <> "E").ToArray())
        Next
        File.WriteAllLines(Path.Combine(Path.GetDirectoryName(Pat), "Gait.enf"), {"[Node Information]", "TYPE=ECLIPSEDATABASE"})
        File.WriteAllLines(Path.Combine(Pat, "Pat.Patient.enf"), {"[Node Information]", "TYPE=SUBJECT"})
        File.WriteAllLines(Path.Combine(Dir, "S1.Session.enf"), {"[Node Information]", "TYPE=SESSION"})
        Host.Controls.Add(B)
        Host.Show()
        ' Marks outlive a Browser (the marked trials of other folders are listed too): none are left from other tests.
        B.ClearMarksToolStripMenuItem.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        B.ClearMarksToolStripMenuItem.PerformClick()
        Host.Close()
        If SavedSettings Is Nothing Then File.Delete(Settings) Else File.WriteAllText(Settings, SavedSettings)
    End Sub

    ' Writes the scheme to its file and loads it back.
    Private Function SavedScheme(entries As XElement()) As SearchScheme
        Utils.UsePublicDataFoldersInsteadOfProgramData = True
        Utils.ManufacturerDirectory = Dir
        Dim scheme As New SearchScheme("s")
        Directory.CreateDirectory(scheme.GetFolder())
        Dim xml = <SearchScheme ReturnType="TRIAL"><%= entries %></SearchScheme>
        xml.Save(scheme.GetSchemeFileName())
        scheme.Load()
        Return scheme
    End Function

    ' Searches the session as the Browser's search thread does: count, then search.
    Private Function Search(entries As XElement()) As EclipseItem()
        Dim s = SavedScheme(entries)
        B.SearchResultsList.ClearObjects()
        AsmSearchedItemCount = 0
        AsmSearchItemTotal = 0
        s.Search(Dir, Nothing, True, B, Nothing)
        s.Search(Dir, Nothing, False, B, Nothing)
        Return B.SearchResultsList.Objects.Cast(Of EclipseItem)().OrderBy(Function(i) i.Name).ToArray()
    End Function

    ' Runs the scheme from the Search tab's Start button over the checked places and returns the names found.
    Private Function StartSearch(entries As XElement()) As String()
        AsmCurrentSearchScheme = SavedScheme(entries)
        B.StartSearchBtn.PerformClick()
        Dim timeout = Date.Now.AddSeconds(30)
        Do Until B.StartSearchBtn.Visible OrElse Date.Now > timeout
            Application.DoEvents()
        Loop
        Return B.SearchResultsList.Objects.Cast(Of EclipseItem)().Select(Function(i) i.Name).OrderBy(Function(n) n).ToArray()
    End Function

    ' A double click in the middle of a cell of a list.
    Private Shared Sub DoubleClick(list As ListView, row As Integer, column As Integer)
        Dim cell = list.Items(row).SubItems(column).Bounds
        Raise(list, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2, 0))
    End Sub

    Private Shared ReadOnly Barefoot As XElement = <TextEntry ID="NOINTRDE" ComparisonOperator="Contains" ComparisonString="barefoot"/>
    Private Shared ReadOnly Shoes As XElement = <TextEntry ID="NOINTRDE" ComparisonOperator="Contains" ComparisonString="shoes"/>
    Private Shared Function Mass(op As String, kg As Integer, Optional andOp As Boolean = True) As XElement
        Return <NumberEntry ID="SUMEBOMA" AndOperator=<%= andOp %> ComparisonOperator=<%= op %> ComparisonNumber=<%= kg %>/>
    End Function
    ' Knee flexion, Func2 over each sample set and Func1 over the sets, greater than 40.
    Private Shared Function Knee(func1 As String, func2 As String, endEvent As String) As XElement
        Return <TimeSeriesEntry ID="JOANKNFLL" ComparisonOperator="GreaterThan" ComparisonNumber="40"
                   StartEvent="LeftFootContact" EndEvent=<%= endEvent %> Func1=<%= func1 %> Func2=<%= func2 %>/>
    End Function

    <Fact>
    Public Sub TextNumberAndTimeSeriesEntriesFindExactlyTheMatchingTrialsWithTheirValues()
        ' The smaller cycle peak is 50 for A (25 for D, which rises half as fast); C is light, B wears shoes, E has no events.
        Dim found = Search({Barefoot, Mass("GreaterThan", 60), Knee("MIN", "MAX", "LeftFootContact")})
        Assert.Equal({"A"}, found.Select(Function(i) i.Name))
        Assert.Equal({"Walk barefoot", "70", "50"}, {found(0).Prop0.ToString(), found(0).Prop1.ToString(), found(0).Prop2.ToString()})
        ' The mean of the samples at the contacts (15s, 55s, 95s) is 55s: above 40 for A and C (27.5 for D); E has no events.
        Assert.Equal({"A", "C"}, Search({Barefoot, Knee("AVG", "MAX", "NONE")}).Select(Function(i) i.Name))
        ' The larger peak (90s) passes for D too; the mean of the two peaks (70s) passes only at s = 1.
        Assert.Equal({"A", "C", "D"}, Search({Barefoot, Knee("MAX", "MAX", "LeftFootContact")}).Select(Function(i) i.Name))
        Assert.Equal({"A", "C"}, Search({Barefoot, Knee("AVG", "MAX", "LeftFootContact")}).Select(Function(i) i.Name))
    End Sub

    <Fact>
    Public Sub AndOrChainsCombineAsWritten()
        ' Listed entries combine left to right: (shoes OR light) AND knee, so B (s = 0.5) drops out.
        Assert.Equal({"C"}, Search({Shoes, Mass("LessThan", 60, False), Knee("AVG", "MAX", "NONE")}).Select(Function(i) i.Name))
        ' Nested in one chain they group to the right: shoes OR (light AND knee).
        Dim chain As New XElement(Shoes)
        Dim light = Mass("LessThan", 60, False)
        chain.Add(light)
        light.Add(Knee("AVG", "MAX", "NONE"))
        Assert.Equal({"B", "C"}, Search({chain}).Select(Function(i) i.Name))
        ' A failed AND still leaves a later OR its say: (shoes AND heavy) OR light.
        Assert.Equal({"B", "C"}, Search({Shoes, Mass("GreaterThan", 60), Mass("LessThan", 60, False)}).Select(Function(i) i.Name))
    End Sub

    <Fact>
    Public Sub FormulaGroupsAreEvaluatedWholeAndUnknownValuesSortLast()
        Dim subject As New EclipseItem(Path.Combine(Dir, "John.mp"), Nothing, New List(Of String))
        File.WriteAllLines(Path.Combine(Dir, "John.mp"), {"$A=2", "$B=1", "$C=2", "$D=3"})
        Dim calc = Function(formula As String) CalcBase.DecodeVariable(New SearchMP(Nothing), formula).Calc(subject).ToDouble()
        Assert.Equal(12.0, calc("$A*($B+$C+$D)"))
        Assert.Equal(18.0, calc("$A*(($B+$C)*$D)"))
        Dim values As New List(Of SType) From {New SDouble(2), New SDouble(1), SType.Unknown, New SDouble(3)}
        values.Sort()
        Assert.Equal({"1", "2", "3", ""}, values.Select(Function(v) v.ToString()))
    End Sub

    <Fact>
    Public Sub AFailedSearchShowsItsErrorAndCanBeStartedAgain()
        ' F's description is a number, which a text comparison refuses on the search thread.
        File.WriteAllText(Path.Combine(Dir, "F.Trial.enf"), $"[TRIAL_INFO]{vbLf}DESCRIPTION=12{vbLf}")
        B.OpenDatabaseFile(Dir)
        B.EclipseTabCtrl.SelectedIndex = 1
        Dim shown As New List(Of String)
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick,
                Sub()
                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(d) d.GetType().Name = "MessageBoxForm").ToList()
                        shown.Add(f.Text)
                        f.Invoke(Sub() f.DialogResult = DialogResult.OK)
                    Next
                End Sub
            closer.Start()
            StartSearch({Barefoot})
        End Using
        Assert.Single(shown)
        Assert.True(B.StartSearchBtn.Visible)
        Assert.False(B.CancelBtn.Visible)
    End Sub

    <Fact>
    Public Sub SearchCoversOnlyTheCheckedPlacesAndADoubleClickedPlaceIsOpened()
        B.OpenDatabaseFile(Pat)
        B.EclipseTabCtrl.SelectedIndex = 1
        Dim places = B.SelectedForSearchList
        Assert.Equal({"S1"}, places.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        DoubleClick(places, 0, 0)
        Assert.Equal(Path.Combine(Dir, "S1"), B.GetNodePath(B.GetActiveNode()))
        ' The session's trials are the places now, all checked; the buttons uncheck and check them all.
        Assert.Equal({"A", "B", "C", "D", "E"}, places.CheckedItems.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(n) n))
        B.UnCheckNodesBtn.PerformClick()
        Assert.Empty(places.CheckedItems)
        B.CheckNodesBtn.PerformClick()
        Assert.Equal(5, places.CheckedItems.Count)
        places.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "A").Checked = False
        Assert.Equal({"C", "D", "E"}, StartSearch({Barefoot}))
    End Sub

    <Fact>
    Public Sub MMarksASelectedResultAndADoubleClickedCellOpensItsTrialFileOrFolder()
        B.OpenDatabaseFile(Dir)
        B.EclipseTabCtrl.SelectedIndex = 1
        Assert.Equal({"A", "C", "D", "E"}, StartSearch({Barefoot}))
        Dim results = B.SearchResultsList
        Dim c = results.Items.Cast(Of ListViewItem).First(Function(i) CType(i.Tag, EclipseItem).Name = "C")
        Dim id = B.GetNodeIDFromPath(Path.Combine(Dir, "C"))
        c.Selected = True
        Raise(results, "OnKeyDown", New KeyEventArgs(Keys.M))
        Assert.True(B.IsMarked(id))
        ' The columns are Patient Classification, Patient, Session, Trial, Subject, then the scheme's values.
        Dim opened As New List(Of String)
        AddHandler B.EditFile, Sub(type, nodeID, f) opened.Add($"{type} {nodeID} {f}")
        DoubleClick(results, c.Index, 3)
        Assert.Equal({$"TRIAL {id} {Path.Combine(Dir, "C.c3d")}"}, opened)
        DoubleClick(results, c.Index, 1)
        Assert.Equal(Path.Combine(Pat, "Pat"), B.GetNodePath(B.GetActiveNode()))
        Assert.Equal(0, B.EclipseTabCtrl.SelectedIndex)
    End Sub
End Class
