Imports System.IO
Imports GlobalUtilities
Imports EclipseBrowser

' Run alone: the search counts, the current scheme and the scheme folder are shared by the whole assembly.
<CollectionDefinition("Search", DisableParallelization:=True)>
Public Class SearchCollection
End Class

<Collection("Search")>
Public Class SearchTests
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ' A session: John weighs 70 kg, Jane 55. Each trial's LKneeAngles X rises by s per frame (11 frames at 100 Hz),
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
    End Sub

    ' Loads the scheme from its file and searches the session as the Browser's search thread does: count, then search.
    Private Function Search(entries As XElement()) As EclipseItem()
        Utils.UsePublicDataFoldersInsteadOfProgramData = True
        Utils.ManufacturerDirectory = Dir
        Dim scheme As New SearchScheme("s")
        Directory.CreateDirectory(scheme.GetFolder())
        Dim xml = <SearchScheme ReturnType="TRIAL"><%= entries %></SearchScheme>
        xml.Save(scheme.GetSchemeFileName())
        scheme.Load()
        Dim browser As New Browser
        AsmSearchedItemCount = 0
        AsmSearchItemTotal = 0
        scheme.Search(Dir, Nothing, True, browser, Nothing)
        scheme.Search(Dir, Nothing, False, browser, Nothing)
        Return browser.SearchResultsList.Objects.Cast(Of EclipseItem)().OrderBy(Function(i) i.Name).ToArray()
    End Function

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
    End Sub
End Class
