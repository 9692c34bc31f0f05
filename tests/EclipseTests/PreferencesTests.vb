Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports GlobalUtilities
Imports EclipseBrowser

' Run alone: the settings folder (Utils) and the Preferences module are shared by the whole process.
<CollectionDefinition("Preferences", DisableParallelization:=True)>
Public Class PreferencesCollection
End Class

<Collection("Preferences")>
Public Class PreferencesTests
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub New()
        ' Settings go to <Dir>/Eclipse, as the Browser's Initialize sets the folders.
        Utils.UsePublicDataFoldersInsteadOfProgramData = True
        Utils.ManufacturerDirectory = Dir
        Utils.ApplicationDirectory = "Eclipse"
        Directory.CreateDirectory(Path.Combine(Dir, "Eclipse"))
        Preferences.InitializeGlobalSettings()
    End Sub

    <Fact>
    Public Sub RegisteredDatabasesStartupChoiceAndFusionFolderSurviveSaveAndLoad()
        Dim gait As New Preferences.EclipseDatabase(Path.Combine(Dir, "Gait", "Gait.enf"))
        Dim walk As New Preferences.EclipseDatabase(Path.Combine(Dir, "Walk", "Walk.enf"))
        walk.Scheme = "Clinical"
        Preferences.RegisteredEclipseDatabases.AddRange({walk, gait})
        ' The database being browsed is stamped on save, so it is listed first after loading.
        AsmCurrentFolder = Path.Combine(Dir, "Gait", "John Smith")

        ' Manage Databases: always start with Walk, Fusion folder typed in, then Close.
        Dim dlg As New PreferencesGlobalOrLocalDlg(Nothing)
        dlg.Show()
        dlg.StartWithRB.Checked = True
        dlg.DatabaseCB.SelectedItem = walk
        dlg.FusionXMLTB.Text = Path.Combine(Dir, "Fusion")
        dlg.Cancel_Button.PerformClick()

        Preferences.RegisteredEclipseDatabases.Clear()
        Preferences.StartupDatabase = Nothing
        Preferences.FusionXMLFileFolder = ""
        Preferences.InitializeGlobalSettings()
        Assert.Equal({gait.ENFPath, walk.ENFPath}, Preferences.RegisteredEclipseDatabases.Select(Function(d) d.ENFPath))
        Assert.Equal({"Default", "Clinical"}, Preferences.RegisteredEclipseDatabases.Select(Function(d) d.Scheme))
        Assert.Equal(walk.ENFPath, Preferences.StartupDatabase.ENFPath)
        Assert.Same(Preferences.RegisteredEclipseDatabases(1), Preferences.StartupDatabase)
        Assert.Equal(Path.Combine(Dir, "Fusion"), Preferences.FusionXMLFileFolder)
    End Sub

    <Fact>
    Public Sub SchemeColumnsNodeTypeNamesAndVersionLabelsSurviveSaveAndLoad()
        ' Edit the scheme as the Edit button of Manage Databases does, then save it on OK.
        Preferences.EclipseDatabase.InitializeColumnLayout("Clinical")
        Dim dlg As New PreferencesDlg
        dlg.Show()
        dlg.ColumnLayoutListView.Items(Preferences.EColumnType.Description).Selected = True
        dlg.DescTextBox.Text = "Desc"
        dlg.WidthTextBox.Text = "150"
        dlg.ChooseFromRB.Checked = True
        ' A removed value is gone from the column too, and the row after it is edited in its place.
        dlg.AddFieldBtn.PerformClick()
        dlg.EditValueTB.Text = "Shod"
        dlg.AddFieldBtn.PerformClick()
        dlg.ChooseFromLB.SelectedIndex = 0
        dlg.RemoveFieldBtn.PerformClick()
        dlg.ChooseFromLB.SelectedIndex = 0
        dlg.EditValueTB.Text = "Barefoot"
        dlg.TrialTB.Text = "Trial,Take,Walk"
        dlg.TrialCB.SelectedItem = "Walk"
        ' A name box emptied on the way to a new name keeps the names it had.
        dlg.SessionTB.Text = ""
        dlg.Version1TB.Text = "Raw"
        dlg.OK_Button.PerformClick()
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        Preferences.EclipseDatabase.SaveColumnLayout("Clinical")

        ' Loading starts again from the defaults.
        Preferences.InitializeGlobalSettings()
        Preferences.C3DVersionStrings(0) = "Labelled"
        Preferences.EclipseDatabase.InitializeColumnLayout("Clinical")
        Dim desc As Preferences.Column = Preferences.ColumnLayoutArray(Preferences.EColumnType.Description)
        Assert.Equal(Preferences.EColumnType.Description, desc.Type)
        Assert.Equal("Desc", desc.MyName)
        Assert.Equal(150, desc.MyWidth)
        Assert.Equal({"Barefoot"}, desc.MyValues.Select(Function(v) v.MyValue))
        Assert.Equal([Enum].GetValues(GetType(Preferences.EColumnType)).Length, Preferences.ColumnLayoutArray.Count)
        Assert.Equal("Walk,Trial,Take", Preferences.NodeTypes(ENodeTypes.ETrial).GetAllTypeStrings())
        Assert.Equal("Walk", Preferences.NodeTypes(ENodeTypes.ETrial).GetDefaultTypeString())
        Assert.Equal("Session", Preferences.NodeTypes(ENodeTypes.ESession).GetDefaultTypeString())
        Assert.Equal("Raw", Preferences.C3DVersionStrings(0))
        ' A scheme loaded without labels keeps the current ones: the default is put back for the other tests.
        Preferences.C3DVersionStrings(0) = "Labelled"
    End Sub

    <Fact>
    Public Sub AsciiExportWritesCsvWithInvariantNumbersAndKeepsEmptyFirstCells()
        ' The table as the search tab hands it over: headers, then the cells' text in the current culture.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim table(,) As Object = {{"Patient Classification", "Trial", "Body Mass", "Left Knee Flex/Ext Angle"},
                                      {"", "Walk01", (72.5).ToString(), (61.25).ToString()}}
            Dim file As String = Path.Combine(Dir, "table.csv")
            AnswerSaveDialog(file)
            ExportExcel.ExportArrayToASCII(table)
            Assert.Equal({"Patient Classification,Trial,Body Mass,Left Knee Flex/Ext Angle", ",Walk01,72.5,61.25"}, System.IO.File.ReadAllLines(file))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ' Once the save dialog is up, types the file name into it and presses Save.
    Private Shared Sub AnswerSaveDialog(file As String)
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim dlg As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().FullName.StartsWith("System.Windows.Forms.CommonDialog"))
                If dlg Is Nothing Then Return
                timer.Stop()
                Dim all = AllControls(dlg)
                all.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                all.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
            End Sub
        timer.Start()
    End Sub

    Private Shared Function AllControls(c As Control) As List(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(AllControls(k))).ToList()
    End Function
End Class
