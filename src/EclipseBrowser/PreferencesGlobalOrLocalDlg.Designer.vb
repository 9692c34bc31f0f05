<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreferencesGlobalOrLocalDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.EditBtn = New System.Windows.Forms.Button()
        Me.CurrentPreferenceCB = New System.Windows.Forms.ComboBox()
        Me.NewMasterNameTB = New System.Windows.Forms.TextBox()
        Me.ErrLabel = New System.Windows.Forms.Label()
        Me.EclipseDBListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CreateNewDBBtn = New System.Windows.Forms.Button()
        Me.UnregisterBtn = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ApplySchemeBtn = New System.Windows.Forms.Button()
        Me.CreateNewSchemeBtn = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BrowseBtn = New System.Windows.Forms.Button()
        Me.FusionXMLTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DatabaseCB = New System.Windows.Forms.ComboBox()
        Me.StartWithRB = New System.Windows.Forms.RadioButton()
        Me.LastUsedRB = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RegisterBtn = New System.Windows.Forms.Button()
        Me.MyToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(517, 611)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(100, 27)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Close"
        '
        'EditBtn
        '
        Me.EditBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EditBtn.Location = New System.Drawing.Point(517, 383)
        Me.EditBtn.Name = "EditBtn"
        Me.EditBtn.Size = New System.Drawing.Size(100, 27)
        Me.EditBtn.TabIndex = 4
        Me.EditBtn.Text = "Edit..."
        Me.MyToolTip.SetToolTip(Me.EditBtn, "Edit the current Preference Scheme settings")
        Me.EditBtn.UseVisualStyleBackColor = True
        '
        'CurrentPreferenceCB
        '
        Me.CurrentPreferenceCB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CurrentPreferenceCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CurrentPreferenceCB.FormattingEnabled = True
        Me.CurrentPreferenceCB.Location = New System.Drawing.Point(516, 356)
        Me.CurrentPreferenceCB.Name = "CurrentPreferenceCB"
        Me.CurrentPreferenceCB.Size = New System.Drawing.Size(100, 21)
        Me.CurrentPreferenceCB.TabIndex = 5
        Me.MyToolTip.SetToolTip(Me.CurrentPreferenceCB, "Lists the available Preference Schemes")
        '
        'NewMasterNameTB
        '
        Me.NewMasterNameTB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewMasterNameTB.Location = New System.Drawing.Point(400, 552)
        Me.NewMasterNameTB.Name = "NewMasterNameTB"
        Me.NewMasterNameTB.Size = New System.Drawing.Size(100, 20)
        Me.NewMasterNameTB.TabIndex = 11
        '
        'ErrLabel
        '
        Me.ErrLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ErrLabel.AutoSize = True
        Me.ErrLabel.ForeColor = System.Drawing.Color.Red
        Me.ErrLabel.Location = New System.Drawing.Point(350, 575)
        Me.ErrLabel.Name = "ErrLabel"
        Me.ErrLabel.Size = New System.Drawing.Size(150, 13)
        Me.ErrLabel.TabIndex = 11
        Me.ErrLabel.Text = "Please enter only text or digits!"
        Me.ErrLabel.Visible = False
        '
        'EclipseDBListView
        '
        Me.EclipseDBListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.EclipseDBListView.FullRowSelect = True
        Me.EclipseDBListView.GridLines = True
        Me.EclipseDBListView.HideSelection = False
        Me.EclipseDBListView.Location = New System.Drawing.Point(13, 94)
        Me.EclipseDBListView.MultiSelect = False
        Me.EclipseDBListView.Name = "EclipseDBListView"
        Me.EclipseDBListView.Size = New System.Drawing.Size(604, 250)
        Me.EclipseDBListView.TabIndex = 12
        Me.EclipseDBListView.UseCompatibleStateImageBehavior = False
        Me.EclipseDBListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Path"
        Me.ColumnHeader2.Width = 400
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Preferences"
        Me.ColumnHeader3.Width = 100
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(196, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Currently Registered Eclipse Databases:"
        '
        'CreateNewDBBtn
        '
        Me.CreateNewDBBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateNewDBBtn.Location = New System.Drawing.Point(516, 416)
        Me.CreateNewDBBtn.Name = "CreateNewDBBtn"
        Me.CreateNewDBBtn.Size = New System.Drawing.Size(100, 27)
        Me.CreateNewDBBtn.TabIndex = 14
        Me.CreateNewDBBtn.Text = "Create..."
        Me.MyToolTip.SetToolTip(Me.CreateNewDBBtn, "Create a new Eclipse Database based on the currently selected Preference Scheme")
        Me.CreateNewDBBtn.UseVisualStyleBackColor = True
        '
        'UnregisterBtn
        '
        Me.UnregisterBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UnregisterBtn.Enabled = False
        Me.UnregisterBtn.Location = New System.Drawing.Point(516, 482)
        Me.UnregisterBtn.Name = "UnregisterBtn"
        Me.UnregisterBtn.Size = New System.Drawing.Size(100, 27)
        Me.UnregisterBtn.TabIndex = 15
        Me.UnregisterBtn.Text = "Unregister..."
        Me.MyToolTip.SetToolTip(Me.UnregisterBtn, "Unregister an Eclipse database and remove it from the list. This does not delete " & _
                "any data.")
        Me.UnregisterBtn.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(13, 359)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(487, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Current Preference Scheme:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ApplySchemeBtn
        '
        Me.ApplySchemeBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplySchemeBtn.Enabled = False
        Me.ApplySchemeBtn.Location = New System.Drawing.Point(516, 515)
        Me.ApplySchemeBtn.Name = "ApplySchemeBtn"
        Me.ApplySchemeBtn.Size = New System.Drawing.Size(100, 27)
        Me.ApplySchemeBtn.TabIndex = 16
        Me.ApplySchemeBtn.Text = "Apply..."
        Me.MyToolTip.SetToolTip(Me.ApplySchemeBtn, "Apply the currently selected Preference Scheme to the currently selected Database")
        Me.ApplySchemeBtn.UseVisualStyleBackColor = True
        '
        'CreateNewSchemeBtn
        '
        Me.CreateNewSchemeBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateNewSchemeBtn.Enabled = False
        Me.CreateNewSchemeBtn.Location = New System.Drawing.Point(516, 548)
        Me.CreateNewSchemeBtn.Name = "CreateNewSchemeBtn"
        Me.CreateNewSchemeBtn.Size = New System.Drawing.Size(100, 27)
        Me.CreateNewSchemeBtn.TabIndex = 17
        Me.CreateNewSchemeBtn.Text = "Copy..."
        Me.MyToolTip.SetToolTip(Me.CreateNewSchemeBtn, "Copy the currently selected Preference Scheeme and name it using the new name")
        Me.CreateNewSchemeBtn.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(13, 423)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(487, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Create New Eclipse Database with Current Preference Scheme:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.Location = New System.Drawing.Point(13, 522)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(487, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Apply Current Preference Scheme to Selected Database:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.Location = New System.Drawing.Point(13, 390)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(487, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Edit Current Preference Scheme:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.Location = New System.Drawing.Point(13, 555)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(381, 13)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Copy Current Preference Scheme, new Name:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(13, 489)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(487, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Unregister Selected Database and Remove from List:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'BrowseBtn
        '
        Me.BrowseBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BrowseBtn.Location = New System.Drawing.Point(471, 614)
        Me.BrowseBtn.Name = "BrowseBtn"
        Me.BrowseBtn.Size = New System.Drawing.Size(29, 20)
        Me.BrowseBtn.TabIndex = 5
        Me.BrowseBtn.Text = "..."
        Me.BrowseBtn.UseVisualStyleBackColor = True
        '
        'FusionXMLTB
        '
        Me.FusionXMLTB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FusionXMLTB.Location = New System.Drawing.Point(147, 614)
        Me.FusionXMLTB.Name = "FusionXMLTB"
        Me.FusionXMLTB.Size = New System.Drawing.Size(318, 20)
        Me.FusionXMLTB.TabIndex = 4
        Me.MyToolTip.SetToolTip(Me.FusionXMLTB, "If you have the Contemplas Fusion tool installed, please specify the location of " & _
                "the Fusion XML file here")
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 617)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Fusion XML file folder:"
        '
        'DatabaseCB
        '
        Me.DatabaseCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatabaseCB.FormattingEnabled = True
        Me.DatabaseCB.Location = New System.Drawing.Point(210, 34)
        Me.DatabaseCB.Name = "DatabaseCB"
        Me.DatabaseCB.Size = New System.Drawing.Size(269, 21)
        Me.DatabaseCB.TabIndex = 2
        '
        'StartWithRB
        '
        Me.StartWithRB.AutoSize = True
        Me.StartWithRB.Location = New System.Drawing.Point(12, 35)
        Me.StartWithRB.Name = "StartWithRB"
        Me.StartWithRB.Size = New System.Drawing.Size(192, 17)
        Me.StartWithRB.TabIndex = 1
        Me.StartWithRB.TabStop = True
        Me.StartWithRB.Text = "Always start with Eclipse Database:"
        Me.MyToolTip.SetToolTip(Me.StartWithRB, "Select this option if you prefer that Eclipse always starts with a specific datab" & _
                "ase")
        Me.StartWithRB.UseVisualStyleBackColor = True
        '
        'LastUsedRB
        '
        Me.LastUsedRB.AutoSize = True
        Me.LastUsedRB.Location = New System.Drawing.Point(12, 12)
        Me.LastUsedRB.Name = "LastUsedRB"
        Me.LastUsedRB.Size = New System.Drawing.Size(218, 17)
        Me.LastUsedRB.TabIndex = 0
        Me.LastUsedRB.TabStop = True
        Me.LastUsedRB.Text = "Start with the last used Eclipse Database"
        Me.MyToolTip.SetToolTip(Me.LastUsedRB, "Select this option if you prefer that Eclipse starts with the same database that " & _
                "was open when it last shut down")
        Me.LastUsedRB.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(13, 456)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(487, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Browse and Register Existing Database:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RegisterBtn
        '
        Me.RegisterBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RegisterBtn.Location = New System.Drawing.Point(516, 449)
        Me.RegisterBtn.Name = "RegisterBtn"
        Me.RegisterBtn.Size = New System.Drawing.Size(100, 27)
        Me.RegisterBtn.TabIndex = 22
        Me.RegisterBtn.Text = "Browse..."
        Me.MyToolTip.SetToolTip(Me.RegisterBtn, "Browse for existing Eclipse Databases that you wish to register for use")
        Me.RegisterBtn.UseVisualStyleBackColor = True
        '
        'PreferencesGlobalOrLocalDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(621, 650)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.RegisterBtn)
        Me.Controls.Add(Me.BrowseBtn)
        Me.Controls.Add(Me.FusionXMLTB)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DatabaseCB)
        Me.Controls.Add(Me.NewMasterNameTB)
        Me.Controls.Add(Me.StartWithRB)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LastUsedRB)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.CreateNewSchemeBtn)
        Me.Controls.Add(Me.EditBtn)
        Me.Controls.Add(Me.ApplySchemeBtn)
        Me.Controls.Add(Me.CurrentPreferenceCB)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.UnregisterBtn)
        Me.Controls.Add(Me.CreateNewDBBtn)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.EclipseDBListView)
        Me.Controls.Add(Me.ErrLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PreferencesGlobalOrLocalDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage Databases"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents EditBtn As System.Windows.Forms.Button
    Friend WithEvents CurrentPreferenceCB As System.Windows.Forms.ComboBox
    Friend WithEvents NewMasterNameTB As System.Windows.Forms.TextBox
    Friend WithEvents ErrLabel As System.Windows.Forms.Label
    Friend WithEvents EclipseDBListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CreateNewDBBtn As System.Windows.Forms.Button
    Friend WithEvents UnregisterBtn As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ApplySchemeBtn As System.Windows.Forms.Button
    Friend WithEvents CreateNewSchemeBtn As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BrowseBtn As System.Windows.Forms.Button
    Friend WithEvents FusionXMLTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DatabaseCB As System.Windows.Forms.ComboBox
    Friend WithEvents StartWithRB As System.Windows.Forms.RadioButton
    Friend WithEvents LastUsedRB As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RegisterBtn As System.Windows.Forms.Button
    Friend WithEvents MyToolTip As System.Windows.Forms.ToolTip

End Class
