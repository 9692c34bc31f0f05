Imports System.IO
Imports GlobalUtilities
Imports System.Windows.Forms
Imports EclipseBrowser

' Run alone: a modal box of a test running beside it would disable the dialog and so its buttons.
<CollectionDefinition("SearchDialog", DisableParallelization:=True)>
Public Class SearchDialogCollection
End Class

<Collection("SearchDialog")>
Public Class SearchDialogTests
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Private Shared Sub Pick(combo As ComboBox, text As String)
        combo.SelectedIndex = combo.FindStringExact(text)
    End Sub

    ' Entries are made in the dialog as a user would: pick the item, comparison and value, then press the buttons.
    Private Shared Sub AddEntry(button As Button, dlg As SearchDialog, group As String, item As String, comparison As String, value As String)
        Pick(dlg.GroupCombo, group)
        Pick(dlg.ItemCombo, item)
        Pick(dlg.ComparisonCombo, comparison)
        dlg.ValueTB.Text = value
        button.PerformClick()
    End Sub

    <Fact>
    Public Sub SchemeMadeInDialogIsSavedLoadsBackAndFindsTheTrial()
        ' Schemes go to <Dir>/Eclipse/SearchSchemes, as the Browser's Initialize sets the folders.
        Utils.UsePublicDataFoldersInsteadOfProgramData = True
        Utils.ManufacturerDirectory = Dir
        Utils.ApplicationDirectory = "Eclipse"
        AsmSearchSchemes.LoadSchemes(New SearchScheme("Default"), False)

        Dim dlg As New SearchDialog
        dlg.Show()
        dlg.NewNameTB.Text = "FastHeavy"
        dlg.NewSchemeBtn.PerformClick()
        AddEntry(dlg.AddBtn, dlg, "Node Information", "Trial description", "contains", "fast")
        AddEntry(dlg.AddToGroupBtn, dlg, "Subject Measurements", "Body Mass", ">", "50")
        AddEntry(dlg.AddBtn, dlg, "Node Information", "Trial notes", "=", "x")
        dlg.RemoveBtn.PerformClick()
        Assert.Equal(2, dlg.EntryListView.Items.Count)
        dlg.SaveBtn.PerformClick()
        dlg.Close()

        ' Reloaded from its file, as the search tab's drop-down does after the dialog.
        AsmSearchSchemes.LoadSchemes(New SearchScheme("Default"), False)
        Assert.Contains("FastHeavy", AsmSearchSchemes.GetNames())
        Dim scheme As SearchScheme = AsmSearchSchemes.GetScheme("FastHeavy")
        Dim first As SearchSchemeEntry = Assert.Single(scheme.MySearchSchemeEntries)
        Assert.IsType(Of SearchSchemeTextEntry)(first)
        Assert.Equal("Trial description contains fast AND Body Mass > 50", first.GetFullString())
        Assert.IsType(Of SearchSchemeNumberEntry)(first.MyNextSchemeEntry)

        ' walk02 is fast and its subject Heavy weighs 80 kg; walk01's subject is too light, walk03 is slow.
        Dim db As String = Directory.CreateDirectory(Path.Combine(Dir, "Session")).FullName
        For Each t In {("walk01", "fast", "Light"), ("walk02", "fast", "Heavy"), ("walk03", "slow", "Heavy")}
            File.WriteAllText(Path.Combine(db, t.Item1 & ".x2d"), "")
            File.WriteAllText(Path.Combine(db, t.Item1 & ".Trial.enf"), $"[Node Information]{vbLf}DESCRIPTION={t.Item2} walk{vbLf}SUBJECTS={t.Item3}{vbLf}")
        Next
        File.WriteAllText(Path.Combine(db, "Light.mp"), "$Bodymass = 40" & vbLf)
        File.WriteAllText(Path.Combine(db, "Heavy.mp"), "$Bodymass = 80" & vbLf)

        ' The two passes of the Browser's search thread: count, then search.
        Dim browser As New Browser
        AsmSearchedItemCount = 0
        AsmSearchItemTotal = 0
        scheme.Search(db, New List(Of String), True, browser, Nothing)
        scheme.Search(db, New List(Of String), False, browser, Nothing)
        Dim found = browser.SearchResultsList.Objects.Cast(Of EclipseItem)().Select(Function(i) i.Name)
        Assert.Equal({"walk02"}, found)
    End Sub
End Class
