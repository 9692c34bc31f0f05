Partial Class Browser
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Browser))
        Me.NodeSymbols = New System.Windows.Forms.ImageList(Me.components)
        Me.BigFileSymbols = New System.Windows.Forms.ImageList(Me.components)
        Me.FileSymbols = New System.Windows.Forms.ImageList(Me.components)
        Me.FileWatcher = New System.IO.FileSystemWatcher()
        Me.C3DWatcher = New System.IO.FileSystemWatcher()
        Me.ShortcutMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MIExportNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.MIOpenNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MIRenameNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.MIDeleteNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MarkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearMarksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MISaveVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.MIRestoreC3D = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MIOpenFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MIDeleteFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.FixedStringDropDown = New System.Windows.Forms.ComboBox()
        Me.FilterTB = New System.Windows.Forms.TextBox()
        Me.PolygonButton = New System.Windows.Forms.Button()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.PatientButton = New System.Windows.Forms.Button()
        Me.FolderUpBtn = New System.Windows.Forms.Button()
        Me.GoFwdBtn = New System.Windows.Forms.Button()
        Me.SessionButton = New System.Windows.Forms.Button()
        Me.GoBackBtn = New System.Windows.Forms.Button()
        Me.PatientClassificationButton = New System.Windows.Forms.Button()
        Me.FirstLastImages = New System.Windows.Forms.ImageList(Me.components)
        Me.TabImages = New System.Windows.Forms.ImageList(Me.components)
        Me.FileSystemImages = New System.Windows.Forms.ImageList(Me.components)
        Me.TipLabel = New System.Windows.Forms.Label()
        Me.MyProgress = New System.Windows.Forms.ProgressBar()
        Me.EclipseTabCtrl = New VSControls.UxTabControl()
        Me.EclipsePage = New System.Windows.Forms.TabPage()
        Me.MainViewSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.FolderTreeView = New System.Windows.Forms.TreeView()
        Me.HideTreeBtn = New System.Windows.Forms.Button()
        Me.ShowTreeBtn = New System.Windows.Forms.Button()
        Me.NodeListView = New System.Windows.Forms.ListView()
        Me.SearchPage = New System.Windows.Forms.TabPage()
        Me.SearchViewSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.UnCheckNodesBtn = New System.Windows.Forms.Button()
        Me.CheckNodesBtn = New System.Windows.Forms.Button()
        Me.SelectedForSearchList = New BrightIdeasSoftware.ObjectListView()
        Me.NodeName = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.ASCIIBtn = New System.Windows.Forms.RadioButton()
        Me.ExcelRB = New System.Windows.Forms.RadioButton()
        Me.ExportPathBtn = New System.Windows.Forms.Button()
        Me.ExportTableBtn = New System.Windows.Forms.Button()
        Me.SchemeDropDown = New System.Windows.Forms.ComboBox()
        Me.EditSearchBtn = New System.Windows.Forms.Button()
        Me.StartSearchBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.EditValueTB = New System.Windows.Forms.TextBox()
        Me.TextBrowser = New System.Windows.Forms.WebBrowser()
        Me.SearchResultsList = New BrightIdeasSoftware.ObjectListView()
        Me.QuickViewPage = New System.Windows.Forms.TabPage()
        Me.QuickViewSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.SearchResultsRB = New System.Windows.Forms.RadioButton()
        Me.CurrentFolderRB = New System.Windows.Forms.RadioButton()
        Me.QV_SW = New SchemeWidget.SchemeWidget()
        Me.QuickViewTrialList = New BrightIdeasSoftware.ObjectListView()
        Me.TrialNameColumn = CType(New BrightIdeasSoftware.OLVColumn(), BrightIdeasSoftware.OLVColumn)
        Me.GraphWPFHost = New System.Windows.Forms.Integration.ElementHost()
        Me.PathButton = New EclipseBrowser.PathButton()
        Me.SearchProgress = New TextProgressbar()
        CType(Me.FileWatcher, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C3DWatcher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ShortcutMenu.SuspendLayout()
        Me.EclipseTabCtrl.SuspendLayout()
        Me.EclipsePage.SuspendLayout()
        Me.MainViewSplitContainer.Panel1.SuspendLayout()
        Me.MainViewSplitContainer.Panel2.SuspendLayout()
        Me.MainViewSplitContainer.SuspendLayout()
        Me.SearchPage.SuspendLayout()
        Me.SearchViewSplitContainer.Panel1.SuspendLayout()
        Me.SearchViewSplitContainer.Panel2.SuspendLayout()
        Me.SearchViewSplitContainer.SuspendLayout()
        CType(Me.SelectedForSearchList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SearchResultsList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.QuickViewPage.SuspendLayout()
        Me.QuickViewSplitContainer.Panel1.SuspendLayout()
        Me.QuickViewSplitContainer.Panel2.SuspendLayout()
        Me.QuickViewSplitContainer.SuspendLayout()
        CType(Me.QuickViewTrialList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NodeSymbols
        '
        Me.NodeSymbols.ImageStream = CType(resources.GetObject("NodeSymbols.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.NodeSymbols.TransparentColor = System.Drawing.Color.White
        Me.NodeSymbols.Images.SetKeyName(0, "proEclipse12.png")
        Me.NodeSymbols.Images.SetKeyName(1, "PatientClassification12.png")
        Me.NodeSymbols.Images.SetKeyName(2, "Patient12.png")
        Me.NodeSymbols.Images.SetKeyName(3, "Session12.png")
        Me.NodeSymbols.Images.SetKeyName(4, "Polygon12.png")
        Me.NodeSymbols.Images.SetKeyName(5, "Trial12.png")
        Me.NodeSymbols.Images.SetKeyName(6, "SubjectSymbol12.png")
        Me.NodeSymbols.Images.SetKeyName(7, "MarkerFile.bmp")
        Me.NodeSymbols.Images.SetKeyName(8, "FolderSymbol12.png")
        Me.NodeSymbols.Images.SetKeyName(9, "UpArrow.bmp")
        Me.NodeSymbols.Images.SetKeyName(10, "DownArrow.bmp")
        Me.NodeSymbols.Images.SetKeyName(11, "TickedPatientClassification.bmp")
        Me.NodeSymbols.Images.SetKeyName(12, "TickedPatient.bmp")
        Me.NodeSymbols.Images.SetKeyName(13, "TickedSession.bmp")
        Me.NodeSymbols.Images.SetKeyName(14, "TickedReport.bmp")
        Me.NodeSymbols.Images.SetKeyName(15, "TickedTrial12.png")
        '
        'BigFileSymbols
        '
        Me.BigFileSymbols.ImageStream = CType(resources.GetObject("BigFileSymbols.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.BigFileSymbols.TransparentColor = System.Drawing.Color.White
        Me.BigFileSymbols.Images.SetKeyName(0, "FolderUpButton.bmp")
        Me.BigFileSymbols.Images.SetKeyName(1, "BigPatientClassification.bmp")
        Me.BigFileSymbols.Images.SetKeyName(2, "BigPatient.bmp")
        Me.BigFileSymbols.Images.SetKeyName(3, "BigSession.bmp")
        Me.BigFileSymbols.Images.SetKeyName(4, "BigEclipse.bmp")
        Me.BigFileSymbols.Images.SetKeyName(5, "BigPolygonFileSymbol.bmp")
        Me.BigFileSymbols.Images.SetKeyName(6, "BigGoBack.bmp")
        Me.BigFileSymbols.Images.SetKeyName(7, "BigGoFwd.bmp")
        Me.BigFileSymbols.Images.SetKeyName(8, "Search.png")
        Me.BigFileSymbols.Images.SetKeyName(9, "ProEclipse24.png")
        Me.BigFileSymbols.Images.SetKeyName(10, "FolderUp24.png")
        Me.BigFileSymbols.Images.SetKeyName(11, "Patient24.png")
        Me.BigFileSymbols.Images.SetKeyName(12, "PatientClassification24.png")
        Me.BigFileSymbols.Images.SetKeyName(13, "Session24.png")
        Me.BigFileSymbols.Images.SetKeyName(14, "Polygon24.png")
        '
        'FileSymbols
        '
        Me.FileSymbols.ImageStream = CType(resources.GetObject("FileSymbols.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.FileSymbols.TransparentColor = System.Drawing.Color.Transparent
        Me.FileSymbols.Images.SetKeyName(0, "MovieSymbol12.png")
        Me.FileSymbols.Images.SetKeyName(1, "AnalogFileSymbol12.png")
        Me.FileSymbols.Images.SetKeyName(2, "X2DSymbol12.png")
        Me.FileSymbols.Images.SetKeyName(3, "C3DSymbol12.png")
        Me.FileSymbols.Images.SetKeyName(4, "Polygon12.png")
        Me.FileSymbols.Images.SetKeyName(5, "SubjectSymbol12.png")
        Me.FileSymbols.Images.SetKeyName(6, "C3DVersion1_12.png")
        Me.FileSymbols.Images.SetKeyName(7, "C3DVersion2_12.png")
        Me.FileSymbols.Images.SetKeyName(8, "C3DVersion3_12.png")
        Me.FileSymbols.Images.SetKeyName(9, "C3DVersion4_12.png")
        '
        'FileWatcher
        '
        Me.FileWatcher.EnableRaisingEvents = True
        Me.FileWatcher.IncludeSubdirectories = True
        Me.FileWatcher.NotifyFilter = CType((System.IO.NotifyFilters.FileName Or System.IO.NotifyFilters.DirectoryName), System.IO.NotifyFilters)
        Me.FileWatcher.SynchronizingObject = Me
        '
        'C3DWatcher
        '
        Me.C3DWatcher.EnableRaisingEvents = True
        Me.C3DWatcher.Filter = "*.c3d"
        Me.C3DWatcher.NotifyFilter = System.IO.NotifyFilters.LastWrite
        Me.C3DWatcher.SynchronizingObject = Me
        '
        'ShortcutMenu
        '
        Me.ShortcutMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MIExportNode, Me.MIOpenNode, Me.ToolStripSeparator3, Me.MIRenameNode, Me.MIDeleteNode, Me.ToolStripSeparator2, Me.MarkToolStripMenuItem, Me.ClearMarksToolStripMenuItem, Me.ToolStripSeparator4, Me.MISaveVersion, Me.MIRestoreC3D, Me.ToolStripSeparator1, Me.MIOpenFile, Me.MIDeleteFile})
        Me.ShortcutMenu.Name = "ShortcutMenu"
        Me.ShortcutMenu.Size = New System.Drawing.Size(214, 268)
        '
        'MIExportNode
        '
        Me.MIExportNode.Name = "MIExportNode"
        Me.MIExportNode.Size = New System.Drawing.Size(213, 24)
        Me.MIExportNode.Text = "Export"
        '
        'MIOpenNode
        '
        Me.MIOpenNode.Name = "MIOpenNode"
        Me.MIOpenNode.Size = New System.Drawing.Size(213, 24)
        Me.MIOpenNode.Tag = "0"
        Me.MIOpenNode.Text = "Open"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(210, 6)
        '
        'MIRenameNode
        '
        Me.MIRenameNode.Name = "MIRenameNode"
        Me.MIRenameNode.Size = New System.Drawing.Size(213, 24)
        Me.MIRenameNode.Tag = "1"
        Me.MIRenameNode.Text = "Rename"
        '
        'MIDeleteNode
        '
        Me.MIDeleteNode.Name = "MIDeleteNode"
        Me.MIDeleteNode.Size = New System.Drawing.Size(213, 24)
        Me.MIDeleteNode.Tag = "2"
        Me.MIDeleteNode.Text = "Delete"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(210, 6)
        '
        'MarkToolStripMenuItem
        '
        Me.MarkToolStripMenuItem.Name = "MarkToolStripMenuItem"
        Me.MarkToolStripMenuItem.Size = New System.Drawing.Size(213, 24)
        Me.MarkToolStripMenuItem.Tag = "3"
        Me.MarkToolStripMenuItem.Text = "Mark"
        '
        'ClearMarksToolStripMenuItem
        '
        Me.ClearMarksToolStripMenuItem.Name = "ClearMarksToolStripMenuItem"
        Me.ClearMarksToolStripMenuItem.Size = New System.Drawing.Size(213, 24)
        Me.ClearMarksToolStripMenuItem.Text = "Clear Marks"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(210, 6)
        '
        'MISaveVersion
        '
        Me.MISaveVersion.Name = "MISaveVersion"
        Me.MISaveVersion.Size = New System.Drawing.Size(213, 24)
        Me.MISaveVersion.Text = "Save C3D Version"
        '
        'MIRestoreC3D
        '
        Me.MIRestoreC3D.Name = "MIRestoreC3D"
        Me.MIRestoreC3D.Size = New System.Drawing.Size(213, 24)
        Me.MIRestoreC3D.Text = "Restore C3D Version"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(210, 6)
        '
        'MIOpenFile
        '
        Me.MIOpenFile.Name = "MIOpenFile"
        Me.MIOpenFile.Size = New System.Drawing.Size(213, 24)
        Me.MIOpenFile.Text = "Open File"
        '
        'MIDeleteFile
        '
        Me.MIDeleteFile.Name = "MIDeleteFile"
        Me.MIDeleteFile.Size = New System.Drawing.Size(213, 24)
        Me.MIDeleteFile.Text = "Delete File"
        '
        'FixedStringDropDown
        '
        Me.FixedStringDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FixedStringDropDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FixedStringDropDown.FormattingEnabled = True
        Me.FixedStringDropDown.Location = New System.Drawing.Point(896, 10)
        Me.FixedStringDropDown.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FixedStringDropDown.Name = "FixedStringDropDown"
        Me.FixedStringDropDown.Size = New System.Drawing.Size(151, 25)
        Me.FixedStringDropDown.TabIndex = 14
        Me.ToolTips.SetToolTip(Me.FixedStringDropDown, "Select a value for the field from the drop-down")
        Me.FixedStringDropDown.Visible = False
        '
        'FilterTB
        '
        Me.FilterTB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterTB.Location = New System.Drawing.Point(1055, 11)
        Me.FilterTB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FilterTB.Name = "FilterTB"
        Me.FilterTB.Size = New System.Drawing.Size(49, 22)
        Me.FilterTB.TabIndex = 20
        Me.ToolTips.SetToolTip(Me.FilterTB, "Filter - enter text to filter the currently displayed Eclipse nodes.")
        '
        'PolygonButton
        '
        Me.PolygonButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PolygonButton.ImageIndex = 14
        Me.PolygonButton.ImageList = Me.BigFileSymbols
        Me.PolygonButton.Location = New System.Drawing.Point(1235, 2)
        Me.PolygonButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PolygonButton.Name = "PolygonButton"
        Me.PolygonButton.Size = New System.Drawing.Size(40, 39)
        Me.PolygonButton.TabIndex = 11
        Me.ToolTips.SetToolTip(Me.PolygonButton, "New Polygon Report")
        Me.PolygonButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.ImageKey = "ProEclipse24.png"
        Me.BrowseButton.ImageList = Me.BigFileSymbols
        Me.BrowseButton.Location = New System.Drawing.Point(5, 2)
        Me.BrowseButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(40, 39)
        Me.BrowseButton.TabIndex = 3
        Me.ToolTips.SetToolTip(Me.BrowseButton, "Main Eclipse menu")
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'PatientButton
        '
        Me.PatientButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PatientButton.ImageKey = "Patient24.png"
        Me.PatientButton.ImageList = Me.BigFileSymbols
        Me.PatientButton.Location = New System.Drawing.Point(1149, 2)
        Me.PatientButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PatientButton.Name = "PatientButton"
        Me.PatientButton.Size = New System.Drawing.Size(40, 39)
        Me.PatientButton.TabIndex = 5
        Me.ToolTips.SetToolTip(Me.PatientButton, "New Patient")
        Me.PatientButton.UseVisualStyleBackColor = True
        '
        'FolderUpBtn
        '
        Me.FolderUpBtn.ImageKey = "FolderUp24.png"
        Me.FolderUpBtn.ImageList = Me.BigFileSymbols
        Me.FolderUpBtn.Location = New System.Drawing.Point(132, 2)
        Me.FolderUpBtn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FolderUpBtn.Name = "FolderUpBtn"
        Me.FolderUpBtn.Size = New System.Drawing.Size(40, 39)
        Me.FolderUpBtn.TabIndex = 4
        Me.ToolTips.SetToolTip(Me.FolderUpBtn, "Move up one folder level")
        Me.FolderUpBtn.UseVisualStyleBackColor = True
        '
        'GoFwdBtn
        '
        Me.GoFwdBtn.Enabled = False
        Me.GoFwdBtn.Image = CType(resources.GetObject("GoFwdBtn.Image"), System.Drawing.Image)
        Me.GoFwdBtn.Location = New System.Drawing.Point(91, 2)
        Me.GoFwdBtn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GoFwdBtn.Name = "GoFwdBtn"
        Me.GoFwdBtn.Size = New System.Drawing.Size(40, 39)
        Me.GoFwdBtn.TabIndex = 13
        Me.ToolTips.SetToolTip(Me.GoFwdBtn, "Go forwards to next node")
        Me.GoFwdBtn.UseVisualStyleBackColor = True
        '
        'SessionButton
        '
        Me.SessionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SessionButton.ImageKey = "Session24.png"
        Me.SessionButton.ImageList = Me.BigFileSymbols
        Me.SessionButton.Location = New System.Drawing.Point(1192, 2)
        Me.SessionButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SessionButton.Name = "SessionButton"
        Me.SessionButton.Size = New System.Drawing.Size(40, 39)
        Me.SessionButton.TabIndex = 6
        Me.ToolTips.SetToolTip(Me.SessionButton, "New Session")
        Me.SessionButton.UseVisualStyleBackColor = True
        '
        'GoBackBtn
        '
        Me.GoBackBtn.Enabled = False
        Me.GoBackBtn.Image = CType(resources.GetObject("GoBackBtn.Image"), System.Drawing.Image)
        Me.GoBackBtn.Location = New System.Drawing.Point(48, 2)
        Me.GoBackBtn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GoBackBtn.Name = "GoBackBtn"
        Me.GoBackBtn.Size = New System.Drawing.Size(40, 39)
        Me.GoBackBtn.TabIndex = 12
        Me.ToolTips.SetToolTip(Me.GoBackBtn, "Go back to last node")
        Me.GoBackBtn.UseVisualStyleBackColor = True
        '
        'PatientClassificationButton
        '
        Me.PatientClassificationButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PatientClassificationButton.ImageKey = "PatientClassification24.png"
        Me.PatientClassificationButton.ImageList = Me.BigFileSymbols
        Me.PatientClassificationButton.Location = New System.Drawing.Point(1108, 2)
        Me.PatientClassificationButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PatientClassificationButton.Name = "PatientClassificationButton"
        Me.PatientClassificationButton.Size = New System.Drawing.Size(40, 39)
        Me.PatientClassificationButton.TabIndex = 9
        Me.ToolTips.SetToolTip(Me.PatientClassificationButton, "New Patient Classification")
        Me.PatientClassificationButton.UseVisualStyleBackColor = True
        '
        'FirstLastImages
        '
        Me.FirstLastImages.ImageStream = CType(resources.GetObject("FirstLastImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.FirstLastImages.TransparentColor = System.Drawing.Color.White
        Me.FirstLastImages.Images.SetKeyName(0, "First.png")
        Me.FirstLastImages.Images.SetKeyName(1, "Last.png")
        '
        'TabImages
        '
        Me.TabImages.ImageStream = CType(resources.GetObject("TabImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TabImages.TransparentColor = System.Drawing.Color.White
        Me.TabImages.Images.SetKeyName(0, "Open.png")
        Me.TabImages.Images.SetKeyName(1, "Search.png")
        Me.TabImages.Images.SetKeyName(2, "Eye.png")
        Me.TabImages.Images.SetKeyName(3, "Open16.png")
        Me.TabImages.Images.SetKeyName(4, "Search16.png")
        '
        'FileSystemImages
        '
        Me.FileSystemImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.FileSystemImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.FileSystemImages.TransparentColor = System.Drawing.Color.White
        '
        'TipLabel
        '
        Me.TipLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TipLabel.AutoSize = True
        Me.TipLabel.ForeColor = System.Drawing.Color.Maroon
        Me.TipLabel.Location = New System.Drawing.Point(499, 14)
        Me.TipLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TipLabel.Name = "TipLabel"
        Me.TipLabel.Size = New System.Drawing.Size(51, 17)
        Me.TipLabel.TabIndex = 41
        Me.TipLabel.Text = "Label1"
        Me.TipLabel.Visible = False
        '
        'MyProgress
        '
        Me.MyProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyProgress.Location = New System.Drawing.Point(180, 11)
        Me.MyProgress.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MyProgress.Name = "MyProgress"
        Me.MyProgress.Size = New System.Drawing.Size(868, 25)
        Me.MyProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.MyProgress.TabIndex = 20
        Me.MyProgress.Visible = False
        '
        'EclipseTabCtrl
        '
        Me.EclipseTabCtrl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EclipseTabCtrl.Controls.Add(Me.EclipsePage)
        Me.EclipseTabCtrl.Controls.Add(Me.SearchPage)
        Me.EclipseTabCtrl.Controls.Add(Me.QuickViewPage)
        Me.EclipseTabCtrl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EclipseTabCtrl.ImageList = Me.TabImages
        Me.EclipseTabCtrl.ItemSize = New System.Drawing.Size(100, 20)
        Me.EclipseTabCtrl.Location = New System.Drawing.Point(0, 44)
        Me.EclipseTabCtrl.Margin = New System.Windows.Forms.Padding(4)
        Me.EclipseTabCtrl.Multiline = True
        Me.EclipseTabCtrl.Name = "EclipseTabCtrl"
        Me.EclipseTabCtrl.SelectedIndex = 0
        Me.EclipseTabCtrl.Size = New System.Drawing.Size(1280, 622)
        Me.EclipseTabCtrl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.EclipseTabCtrl.TabIndex = 40
        '
        'EclipsePage
        '
        Me.EclipsePage.Controls.Add(Me.MainViewSplitContainer)
        Me.EclipsePage.ImageKey = "Open16.png"
        Me.EclipsePage.Location = New System.Drawing.Point(4, 4)
        Me.EclipsePage.Margin = New System.Windows.Forms.Padding(4)
        Me.EclipsePage.Name = "EclipsePage"
        Me.EclipsePage.Padding = New System.Windows.Forms.Padding(4)
        Me.EclipsePage.Size = New System.Drawing.Size(1272, 594)
        Me.EclipsePage.TabIndex = 0
        Me.EclipsePage.Text = "Navigate"
        Me.ToolTips.SetToolTip(Me.EclipsePage, "Show the Eclipse Navigate pane")
        Me.EclipsePage.UseVisualStyleBackColor = True
        '
        'MainViewSplitContainer
        '
        Me.MainViewSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainViewSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.MainViewSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.MainViewSplitContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.MainViewSplitContainer.Name = "MainViewSplitContainer"
        '
        'MainViewSplitContainer.Panel1
        '
        Me.MainViewSplitContainer.Panel1.Controls.Add(Me.FolderTreeView)
        Me.MainViewSplitContainer.Panel1MinSize = 240
        '
        'MainViewSplitContainer.Panel2
        '
        Me.MainViewSplitContainer.Panel2.Controls.Add(Me.HideTreeBtn)
        Me.MainViewSplitContainer.Panel2.Controls.Add(Me.ShowTreeBtn)
        Me.MainViewSplitContainer.Panel2.Controls.Add(Me.NodeListView)
        Me.MainViewSplitContainer.Panel2MinSize = 45
        Me.MainViewSplitContainer.Size = New System.Drawing.Size(1269, 586)
        Me.MainViewSplitContainer.SplitterDistance = 250
        Me.MainViewSplitContainer.SplitterWidth = 8
        Me.MainViewSplitContainer.TabIndex = 19
        '
        'FolderTreeView
        '
        Me.FolderTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderTreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderTreeView.HideSelection = False
        Me.FolderTreeView.HotTracking = True
        Me.FolderTreeView.ImageIndex = 0
        Me.FolderTreeView.ImageList = Me.NodeSymbols
        Me.FolderTreeView.Location = New System.Drawing.Point(0, 0)
        Me.FolderTreeView.Margin = New System.Windows.Forms.Padding(4)
        Me.FolderTreeView.Name = "FolderTreeView"
        Me.FolderTreeView.SelectedImageIndex = 0
        Me.FolderTreeView.Size = New System.Drawing.Size(249, 585)
        Me.FolderTreeView.TabIndex = 18
        '
        'HideTreeBtn
        '
        Me.HideTreeBtn.ImageIndex = 0
        Me.HideTreeBtn.ImageList = Me.FirstLastImages
        Me.HideTreeBtn.Location = New System.Drawing.Point(SHGFI_ICON, 215)
        Me.HideTreeBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.HideTreeBtn.Name = "HideTreeBtn"
        Me.HideTreeBtn.Size = New System.Drawing.Size(40, 38)
        Me.HideTreeBtn.TabIndex = 19
        Me.ToolTips.SetToolTip(Me.HideTreeBtn, "Hide Folder Tree")
        Me.HideTreeBtn.UseVisualStyleBackColor = True
        Me.HideTreeBtn.Visible = False
        '
        'ShowTreeBtn
        '
        Me.ShowTreeBtn.ImageIndex = 1
        Me.ShowTreeBtn.ImageList = Me.FirstLastImages
        Me.ShowTreeBtn.Location = New System.Drawing.Point(SHGFI_ICON, 170)
        Me.ShowTreeBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.ShowTreeBtn.Name = "ShowTreeBtn"
        Me.ShowTreeBtn.Size = New System.Drawing.Size(40, 38)
        Me.ShowTreeBtn.TabIndex = 1
        Me.ToolTips.SetToolTip(Me.ShowTreeBtn, "Show Folder Tree")
        Me.ShowTreeBtn.UseVisualStyleBackColor = True
        Me.ShowTreeBtn.Visible = False
        '
        'NodeListView
        '
        Me.NodeListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NodeListView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodeListView.FullRowSelect = True
        Me.NodeListView.GridLines = True
        Me.NodeListView.HideSelection = False
        Me.NodeListView.Location = New System.Drawing.Point(0, 0)
        Me.NodeListView.Margin = New System.Windows.Forms.Padding(4)
        Me.NodeListView.Name = "NodeListView"
        Me.NodeListView.OwnerDraw = True
        Me.NodeListView.Size = New System.Drawing.Size(1010, 585)
        Me.NodeListView.SmallImageList = Me.NodeSymbols
        Me.NodeListView.TabIndex = 0
        Me.NodeListView.UseCompatibleStateImageBehavior = False
        Me.NodeListView.View = System.Windows.Forms.View.Details
        '
        'SearchPage
        '
        Me.SearchPage.Controls.Add(Me.SearchViewSplitContainer)
        Me.SearchPage.ImageKey = "Search16.png"
        Me.SearchPage.Location = New System.Drawing.Point(4, 4)
        Me.SearchPage.Margin = New System.Windows.Forms.Padding(4)
        Me.SearchPage.Name = "SearchPage"
        Me.SearchPage.Padding = New System.Windows.Forms.Padding(4)
        Me.SearchPage.Size = New System.Drawing.Size(1272, 594)
        Me.SearchPage.TabIndex = 1
        Me.SearchPage.Text = "Search"
        Me.ToolTips.SetToolTip(Me.SearchPage, "Show the Eclipse Search pane")
        Me.SearchPage.UseVisualStyleBackColor = True
        '
        'SearchViewSplitContainer
        '
        Me.SearchViewSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchViewSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SearchViewSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.SearchViewSplitContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.SearchViewSplitContainer.Name = "SearchViewSplitContainer"
        '
        'SearchViewSplitContainer.Panel1
        '
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.Label7)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.UnCheckNodesBtn)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.CheckNodesBtn)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.SelectedForSearchList)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.ASCIIBtn)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.ExcelRB)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.ExportPathBtn)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.ExportTableBtn)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.SearchProgress)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.SchemeDropDown)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.EditSearchBtn)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.StartSearchBtn)
        Me.SearchViewSplitContainer.Panel1.Controls.Add(Me.CancelBtn)
        Me.SearchViewSplitContainer.Panel1MinSize = 240
        '
        'SearchViewSplitContainer.Panel2
        '
        Me.SearchViewSplitContainer.Panel2.Controls.Add(Me.EditValueTB)
        Me.SearchViewSplitContainer.Panel2.Controls.Add(Me.TextBrowser)
        Me.SearchViewSplitContainer.Panel2.Controls.Add(Me.SearchResultsList)
        Me.SearchViewSplitContainer.Panel2MinSize = 45
        Me.SearchViewSplitContainer.Size = New System.Drawing.Size(1269, 586)
        Me.SearchViewSplitContainer.SplitterDistance = 250
        Me.SearchViewSplitContainer.SplitterWidth = 8
        Me.SearchViewSplitContainer.TabIndex = 63
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(85, 116)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 16)
        Me.Label7.TabIndex = 62
        Me.Label7.Text = "Check/uncheck:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UnCheckNodesBtn
        '
        Me.UnCheckNodesBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnCheckNodesBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnCheckNodesBtn.Image = My.Resources.Resources.Erase24
        Me.UnCheckNodesBtn.Location = New System.Drawing.Point(209, 102)
        Me.UnCheckNodesBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.UnCheckNodesBtn.Name = "UnCheckNodesBtn"
        Me.UnCheckNodesBtn.Size = New System.Drawing.Size(40, 39)
        Me.UnCheckNodesBtn.TabIndex = 60
        Me.ToolTips.SetToolTip(Me.UnCheckNodesBtn, "Uncheck all nodes")
        Me.UnCheckNodesBtn.UseVisualStyleBackColor = True
        '
        'CheckNodesBtn
        '
        Me.CheckNodesBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckNodesBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckNodesBtn.Image = My.Resources.Resources.CheckBoxes24
        Me.CheckNodesBtn.Location = New System.Drawing.Point(166, 102)
        Me.CheckNodesBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckNodesBtn.Name = "CheckNodesBtn"
        Me.CheckNodesBtn.Size = New System.Drawing.Size(40, 39)
        Me.CheckNodesBtn.TabIndex = 59
        Me.ToolTips.SetToolTip(Me.CheckNodesBtn, "Check all nodes")
        Me.CheckNodesBtn.UseVisualStyleBackColor = True
        '
        'SelectedForSearchList
        '
        Me.SelectedForSearchList.AllColumns.Add(Me.NodeName)
        Me.SelectedForSearchList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectedForSearchList.CheckBoxes = True
        Me.SelectedForSearchList.CheckedAspectName = "Selected"
        Me.SelectedForSearchList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NodeName})
        Me.SelectedForSearchList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectedForSearchList.FullRowSelect = True
        Me.SelectedForSearchList.GridLines = True
        Me.SelectedForSearchList.Location = New System.Drawing.Point(0, 150)
        Me.SelectedForSearchList.Margin = New System.Windows.Forms.Padding(4)
        Me.SelectedForSearchList.Name = "SelectedForSearchList"
        Me.SelectedForSearchList.RowHeight = 16
        Me.SelectedForSearchList.ShowGroups = False
        Me.SelectedForSearchList.Size = New System.Drawing.Size(248, 435)
        Me.SelectedForSearchList.SmallImageList = Me.NodeSymbols
        Me.SelectedForSearchList.TabIndex = 42
        Me.SelectedForSearchList.UseCompatibleStateImageBehavior = False
        Me.SelectedForSearchList.View = System.Windows.Forms.View.Details
        '
        'NodeName
        '
        Me.NodeName.AspectName = "Name"
        Me.NodeName.FillsFreeSpace = True
        Me.NodeName.Text = "Check nodes to search:"
        Me.NodeName.Width = 150
        '
        'ASCIIBtn
        '
        Me.ASCIIBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ASCIIBtn.Location = New System.Drawing.Point(85, 71)
        Me.ASCIIBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.ASCIIBtn.Name = "ASCIIBtn"
        Me.ASCIIBtn.Size = New System.Drawing.Size(69, 21)
        Me.ASCIIBtn.TabIndex = 56
        Me.ASCIIBtn.Text = "Export ASCII:"
        Me.ASCIIBtn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTips.SetToolTip(Me.ASCIIBtn, "Select this option if you wish to export the results to an ASCII file")
        Me.ASCIIBtn.UseVisualStyleBackColor = True
        '
        'ExcelRB
        '
        Me.ExcelRB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelRB.Checked = True
        Me.ExcelRB.Location = New System.Drawing.Point(85, 48)
        Me.ExcelRB.Margin = New System.Windows.Forms.Padding(4)
        Me.ExcelRB.Name = "ExcelRB"
        Me.ExcelRB.Size = New System.Drawing.Size(69, 21)
        Me.ExcelRB.TabIndex = 55
        Me.ExcelRB.TabStop = True
        Me.ExcelRB.Text = "Export Excel:"
        Me.ExcelRB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTips.SetToolTip(Me.ExcelRB, "Select this option if you wish to export the search results to Microsoft Excel")
        Me.ExcelRB.UseVisualStyleBackColor = True
        '
        'ExportPathBtn
        '
        Me.ExportPathBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportPathBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportPathBtn.Image = My.Resources.Resources.ExportTxt24
        Me.ExportPathBtn.Location = New System.Drawing.Point(209, 50)
        Me.ExportPathBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.ExportPathBtn.Name = "ExportPathBtn"
        Me.ExportPathBtn.Size = New System.Drawing.Size(40, 39)
        Me.ExportPathBtn.TabIndex = 53
        Me.ToolTips.SetToolTip(Me.ExportPathBtn, "Export the paths to the files returned by the search")
        Me.ExportPathBtn.UseVisualStyleBackColor = True
        '
        'ExportTableBtn
        '
        Me.ExportTableBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportTableBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportTableBtn.Image = My.Resources.Resources.ExportTable24
        Me.ExportTableBtn.Location = New System.Drawing.Point(166, 50)
        Me.ExportTableBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.ExportTableBtn.Name = "ExportTableBtn"
        Me.ExportTableBtn.Size = New System.Drawing.Size(40, 39)
        Me.ExportTableBtn.TabIndex = 52
        Me.ToolTips.SetToolTip(Me.ExportTableBtn, "Export search results as a table")
        Me.ExportTableBtn.UseVisualStyleBackColor = True
        '
        'SchemeDropDown
        '
        Me.SchemeDropDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SchemeDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SchemeDropDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchemeDropDown.FormattingEnabled = True
        Me.SchemeDropDown.Location = New System.Drawing.Point(107, 9)
        Me.SchemeDropDown.Margin = New System.Windows.Forms.Padding(4)
        Me.SchemeDropDown.Name = "SchemeDropDown"
        Me.SchemeDropDown.Size = New System.Drawing.Size(100, 25)
        Me.SchemeDropDown.TabIndex = 38
        '
        'EditSearchBtn
        '
        Me.EditSearchBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditSearchBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditSearchBtn.Image = My.Resources.Resources.EditDoc24
        Me.EditSearchBtn.Location = New System.Drawing.Point(209, 0)
        Me.EditSearchBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.EditSearchBtn.Name = "EditSearchBtn"
        Me.EditSearchBtn.Size = New System.Drawing.Size(40, 39)
        Me.EditSearchBtn.TabIndex = 39
        Me.ToolTips.SetToolTip(Me.EditSearchBtn, "Open search queries for editing")
        Me.EditSearchBtn.UseVisualStyleBackColor = True
        '
        'StartSearchBtn
        '
        Me.StartSearchBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartSearchBtn.Image = My.Resources.Resources.SearchNext48
        Me.StartSearchBtn.Location = New System.Drawing.Point(0, 0)
        Me.StartSearchBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.StartSearchBtn.Name = "StartSearchBtn"
        Me.StartSearchBtn.Size = New System.Drawing.Size(80, 142)
        Me.StartSearchBtn.TabIndex = 37
        Me.ToolTips.SetToolTip(Me.StartSearchBtn, "Run currently selected search query")
        Me.StartSearchBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Image = My.Resources.Resources.Cancel1
        Me.CancelBtn.Location = New System.Drawing.Point(0, 0)
        Me.CancelBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(80, 142)
        Me.CancelBtn.TabIndex = 19
        Me.ToolTips.SetToolTip(Me.CancelBtn, "Cancel search")
        Me.CancelBtn.UseVisualStyleBackColor = True
        Me.CancelBtn.Visible = False
        '
        'EditValueTB
        '
        Me.EditValueTB.AcceptsReturn = True
        Me.EditValueTB.Location = New System.Drawing.Point(637, 36)
        Me.EditValueTB.Margin = New System.Windows.Forms.Padding(4)
        Me.EditValueTB.Name = "EditValueTB"
        Me.EditValueTB.Size = New System.Drawing.Size(161, 23)
        Me.EditValueTB.TabIndex = 41
        Me.EditValueTB.Visible = False
        '
        'TextBrowser
        '
        Me.TextBrowser.AllowNavigation = False
        Me.TextBrowser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBrowser.IsWebBrowserContextMenuEnabled = False
        Me.TextBrowser.Location = New System.Drawing.Point(0, 0)
        Me.TextBrowser.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBrowser.MinimumSize = New System.Drawing.Size(25, 25)
        Me.TextBrowser.Name = "TextBrowser"
        Me.TextBrowser.Size = New System.Drawing.Size(1011, 150)
        Me.TextBrowser.TabIndex = 36
        Me.ToolTips.SetToolTip(Me.TextBrowser, "The currently selected search - click the link(s) to edit the value(s).")
        '
        'SearchResultsList
        '
        Me.SearchResultsList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchResultsList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchResultsList.FullRowSelect = True
        Me.SearchResultsList.GridLines = True
        Me.SearchResultsList.HideSelection = False
        Me.SearchResultsList.Location = New System.Drawing.Point(0, 150)
        Me.SearchResultsList.Margin = New System.Windows.Forms.Padding(4)
        Me.SearchResultsList.Name = "SearchResultsList"
        Me.SearchResultsList.ShowGroups = False
        Me.SearchResultsList.Size = New System.Drawing.Size(1010, 435)
        Me.SearchResultsList.TabIndex = 16
        Me.SearchResultsList.UseCompatibleStateImageBehavior = False
        Me.SearchResultsList.View = System.Windows.Forms.View.Details
        '
        'QuickViewPage
        '
        Me.QuickViewPage.Controls.Add(Me.QuickViewSplitContainer)
        Me.QuickViewPage.ImageKey = "Eye.png"
        Me.QuickViewPage.Location = New System.Drawing.Point(4, 4)
        Me.QuickViewPage.Margin = New System.Windows.Forms.Padding(4)
        Me.QuickViewPage.Name = "QuickViewPage"
        Me.QuickViewPage.Size = New System.Drawing.Size(1272, 594)
        Me.QuickViewPage.TabIndex = 3
        Me.QuickViewPage.Text = "Quick View"
        Me.ToolTips.SetToolTip(Me.QuickViewPage, "Show the Eclipse Quick View pane")
        Me.QuickViewPage.UseVisualStyleBackColor = True
        '
        'QuickViewSplitContainer
        '
        Me.QuickViewSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuickViewSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.QuickViewSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.QuickViewSplitContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.QuickViewSplitContainer.Name = "QuickViewSplitContainer"
        '
        'QuickViewSplitContainer.Panel1
        '
        Me.QuickViewSplitContainer.Panel1.Controls.Add(Me.SearchResultsRB)
        Me.QuickViewSplitContainer.Panel1.Controls.Add(Me.CurrentFolderRB)
        Me.QuickViewSplitContainer.Panel1.Controls.Add(Me.QV_SW)
        Me.QuickViewSplitContainer.Panel1.Controls.Add(Me.QuickViewTrialList)
        Me.QuickViewSplitContainer.Panel1MinSize = 240
        '
        'QuickViewSplitContainer.Panel2
        '
        Me.QuickViewSplitContainer.Panel2.Controls.Add(Me.GraphWPFHost)
        Me.QuickViewSplitContainer.Panel2MinSize = 45
        Me.QuickViewSplitContainer.Size = New System.Drawing.Size(1269, 666)
        Me.QuickViewSplitContainer.SplitterDistance = 250
        Me.QuickViewSplitContainer.SplitterWidth = 8
        Me.QuickViewSplitContainer.TabIndex = 44
        '
        'SearchResultsRB
        '
        Me.SearchResultsRB.AutoSize = True
        Me.SearchResultsRB.Enabled = False
        Me.SearchResultsRB.Location = New System.Drawing.Point(131, 36)
        Me.SearchResultsRB.Margin = New System.Windows.Forms.Padding(4)
        Me.SearchResultsRB.Name = "SearchResultsRB"
        Me.SearchResultsRB.Size = New System.Drawing.Size(125, 21)
        Me.SearchResultsRB.TabIndex = 45
        Me.SearchResultsRB.Text = "Search Results"
        Me.ToolTips.SetToolTip(Me.SearchResultsRB, "Select this option to show the files from the latest search")
        Me.SearchResultsRB.UseVisualStyleBackColor = True
        '
        'CurrentFolderRB
        '
        Me.CurrentFolderRB.AutoSize = True
        Me.CurrentFolderRB.Checked = True
        Me.CurrentFolderRB.Location = New System.Drawing.Point(11, 36)
        Me.CurrentFolderRB.Margin = New System.Windows.Forms.Padding(4)
        Me.CurrentFolderRB.Name = "CurrentFolderRB"
        Me.CurrentFolderRB.Size = New System.Drawing.Size(120, 21)
        Me.CurrentFolderRB.TabIndex = 44
        Me.CurrentFolderRB.TabStop = True
        Me.CurrentFolderRB.Text = "Current Folder"
        Me.ToolTips.SetToolTip(Me.CurrentFolderRB, "Select this option to show the files in the currently selected folder")
        Me.CurrentFolderRB.UseVisualStyleBackColor = True
        '
        'QV_SW
        '
        Me.QV_SW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QV_SW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QV_SW.Location = New System.Drawing.Point(0, 0)
        Me.QV_SW.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
        Me.QV_SW.Name = "QV_SW"
        Me.QV_SW.SelectedIndex = -1
        Me.QV_SW.SelectedItem = ""
        Me.QV_SW.Size = New System.Drawing.Size(250, 26)
        Me.QV_SW.TabIndex = 43
        '
        'QuickViewTrialList
        '
        Me.QuickViewTrialList.AllColumns.Add(Me.TrialNameColumn)
        Me.QuickViewTrialList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuickViewTrialList.CheckBoxes = True
        Me.QuickViewTrialList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TrialNameColumn})
        Me.QuickViewTrialList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuickViewTrialList.FullRowSelect = True
        Me.QuickViewTrialList.GridLines = True
        Me.QuickViewTrialList.Location = New System.Drawing.Point(0, 65)
        Me.QuickViewTrialList.Margin = New System.Windows.Forms.Padding(4)
        Me.QuickViewTrialList.Name = "QuickViewTrialList"
        Me.QuickViewTrialList.ShowGroups = False
        Me.QuickViewTrialList.Size = New System.Drawing.Size(249, 600)
        Me.QuickViewTrialList.SmallImageList = Me.FileSymbols
        Me.QuickViewTrialList.TabIndex = 18
        Me.QuickViewTrialList.UseCompatibleStateImageBehavior = False
        Me.QuickViewTrialList.View = System.Windows.Forms.View.Details
        '
        'TrialNameColumn
        '
        Me.TrialNameColumn.AspectName = "FileName"
        Me.TrialNameColumn.FillsFreeSpace = True
        Me.TrialNameColumn.Text = "Check trial to View:"
        Me.TrialNameColumn.Width = 200
        '
        'GraphWPFHost
        '
        Me.GraphWPFHost.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GraphWPFHost.Location = New System.Drawing.Point(0, 0)
        Me.GraphWPFHost.Margin = New System.Windows.Forms.Padding(4)
        Me.GraphWPFHost.Name = "GraphWPFHost"
        Me.GraphWPFHost.Size = New System.Drawing.Size(1011, 586)
        Me.GraphWPFHost.TabIndex = 42
        Me.GraphWPFHost.Child = Nothing
        '
        'PathButton
        '
        Me.PathButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PathButton.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PathButton.Location = New System.Drawing.Point(180, 10)
        Me.PathButton.Margin = New System.Windows.Forms.Padding(4)
        Me.PathButton.Name = "PathButton"
        Me.PathButton.Size = New System.Drawing.Size(868, 26)
        Me.PathButton.TabIndex = 20
        Me.ToolTips.SetToolTip(Me.PathButton, "The current path inside the Eclipse hierarchy")
        Me.PathButton.UseVisualStyleBackColor = False
        '
        'SearchProgress
        '
        Me.SearchProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchProgress.Location = New System.Drawing.Point(83, 9)
        Me.SearchProgress.Margin = New System.Windows.Forms.Padding(4)
        Me.SearchProgress.Name = "SearchProgress"
        Me.SearchProgress.Size = New System.Drawing.Size(124, 26)
        Me.SearchProgress.TabIndex = 58
        Me.ToolTips.SetToolTip(Me.SearchProgress, "Progress of the currently running search")
        Me.SearchProgress.Value = 50
        Me.SearchProgress.Visible = False
        '
        'Browser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.MyProgress)
        Me.Controls.Add(Me.TipLabel)
        Me.Controls.Add(Me.PolygonButton)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.FilterTB)
        Me.Controls.Add(Me.FixedStringDropDown)
        Me.Controls.Add(Me.PathButton)
        Me.Controls.Add(Me.PatientButton)
        Me.Controls.Add(Me.FolderUpBtn)
        Me.Controls.Add(Me.GoFwdBtn)
        Me.Controls.Add(Me.SessionButton)
        Me.Controls.Add(Me.GoBackBtn)
        Me.Controls.Add(Me.PatientClassificationButton)
        Me.Controls.Add(Me.EclipseTabCtrl)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Browser"
        Me.Size = New System.Drawing.Size(1280, 665)
        CType(Me.FileWatcher, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C3DWatcher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ShortcutMenu.ResumeLayout(False)
        Me.EclipseTabCtrl.ResumeLayout(False)
        Me.EclipsePage.ResumeLayout(False)
        Me.MainViewSplitContainer.Panel1.ResumeLayout(False)
        Me.MainViewSplitContainer.Panel2.ResumeLayout(False)
        Me.MainViewSplitContainer.ResumeLayout(False)
        Me.SearchPage.ResumeLayout(False)
        Me.SearchViewSplitContainer.Panel1.ResumeLayout(False)
        Me.SearchViewSplitContainer.Panel2.ResumeLayout(False)
        Me.SearchViewSplitContainer.Panel2.PerformLayout()
        Me.SearchViewSplitContainer.ResumeLayout(False)
        CType(Me.SelectedForSearchList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SearchResultsList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.QuickViewPage.ResumeLayout(False)
        Me.QuickViewSplitContainer.Panel1.ResumeLayout(False)
        Me.QuickViewSplitContainer.Panel1.PerformLayout()
        Me.QuickViewSplitContainer.Panel2.ResumeLayout(False)
        Me.QuickViewSplitContainer.ResumeLayout(False)
        CType(Me.QuickViewTrialList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
