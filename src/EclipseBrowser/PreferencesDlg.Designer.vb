<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreferencesDlg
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
        Me.components = New System.ComponentModel.Container
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.ColumnLayoutListView = New System.Windows.Forms.ListView
        Me.Column = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Field = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Descriptor = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Width = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Label2 = New System.Windows.Forms.Label
        Me.FieldCombo = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.DescTextBox = New System.Windows.Forms.TextBox
        Me.WidthTextBox = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.AddBtn = New System.Windows.Forms.Button
        Me.RemoveBtn = New System.Windows.Forms.Button
        Me.UpBtn = New System.Windows.Forms.Button
        Me.DownBtn = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TypeFreelyRB = New System.Windows.Forms.RadioButton
        Me.ChooseFromRB = New System.Windows.Forms.RadioButton
        Me.MutuallyExclusive = New System.Windows.Forms.CheckBox
        Me.EditValueTB = New System.Windows.Forms.TextBox
        Me.RemoveFieldBtn = New System.Windows.Forms.Button
        Me.AddFieldBtn = New System.Windows.Forms.Button
        Me.ChooseFromLB = New System.Windows.Forms.ListBox
        Me.ForcePlateGroupBox = New System.Windows.Forms.GroupBox
        Me.FPColourBtn = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.FPDescTextBox = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.StrikeTypeCombo = New System.Windows.Forms.ComboBox
        Me.FixedFieldGroupBox = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TopCB = New System.Windows.Forms.ComboBox
        Me.IntermediateCB = New System.Windows.Forms.ComboBox
        Me.SessionCB = New System.Windows.Forms.ComboBox
        Me.TrialCB = New System.Windows.Forms.ComboBox
        Me.ReportCB = New System.Windows.Forms.ComboBox
        Me.SubjectCB = New System.Windows.Forms.ComboBox
        Me.SubjectTB = New System.Windows.Forms.TextBox
        Me.ReportTB = New System.Windows.Forms.TextBox
        Me.TrialTB = New System.Windows.Forms.TextBox
        Me.SessionTB = New System.Windows.Forms.TextBox
        Me.IntermediateTB = New System.Windows.Forms.TextBox
        Me.TopTB = New System.Windows.Forms.TextBox
        Me.WalkwayTextureBtn = New System.Windows.Forms.Button
        Me.WalkwayTextureTB = New System.Windows.Forms.TextBox
        Me.FloorTextureBtn = New System.Windows.Forms.Button
        Me.FloorTextureTB = New System.Windows.Forms.TextBox
        Me.WallTextureBtn = New System.Windows.Forms.Button
        Me.WallTextureTB = New System.Windows.Forms.TextBox
        Me.Version1TB = New System.Windows.Forms.TextBox
        Me.Version2TB = New System.Windows.Forms.TextBox
        Me.Version3TB = New System.Windows.Forms.TextBox
        Me.Version4TB = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.ExternalPathGroupBox = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.C3DVersionGroupBox = New System.Windows.Forms.GroupBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ForcePlateGroupBox.SuspendLayout()
        Me.FixedFieldGroupBox.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.ExternalPathGroupBox.SuspendLayout()
        Me.C3DVersionGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(860, 533)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Save"
        Me.ToolTip.SetToolTip(Me.OK_Button, "Save all changes and exit")
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.ToolTip.SetToolTip(Me.Cancel_Button, "Discard all changes and exit")
        '
        'ColumnLayoutListView
        '
        Me.ColumnLayoutListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Column, Me.Field, Me.Descriptor, Me.Width})
        Me.ColumnLayoutListView.FullRowSelect = True
        Me.ColumnLayoutListView.GridLines = True
        Me.ColumnLayoutListView.HideSelection = False
        Me.ColumnLayoutListView.Location = New System.Drawing.Point(6, 18)
        Me.ColumnLayoutListView.MultiSelect = False
        Me.ColumnLayoutListView.Name = "ColumnLayoutListView"
        Me.ColumnLayoutListView.Size = New System.Drawing.Size(408, 204)
        Me.ColumnLayoutListView.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.ColumnLayoutListView, "Select the Eclipse column you wish to edit from this list")
        Me.ColumnLayoutListView.UseCompatibleStateImageBehavior = False
        Me.ColumnLayoutListView.View = System.Windows.Forms.View.Details
        '
        'Column
        '
        Me.Column.Text = "Column"
        '
        'Field
        '
        Me.Field.Text = "Field name"
        Me.Field.Width = 140
        '
        'Descriptor
        '
        Me.Descriptor.Text = "Descriptor"
        Me.Descriptor.Width = 140
        '
        'Width
        '
        Me.Width.Text = "Width"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 230)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Choose field:"
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.Enabled = False
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(11, 246)
        Me.FieldCombo.Name = "FieldCombo"
        Me.FieldCombo.Size = New System.Drawing.Size(141, 21)
        Me.FieldCombo.TabIndex = 4
        Me.ToolTip.SetToolTip(Me.FieldCombo, "Choose the field the column will display in the Eclipse interface")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(164, 230)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Descriptor:"
        '
        'DescTextBox
        '
        Me.DescTextBox.Enabled = False
        Me.DescTextBox.Location = New System.Drawing.Point(158, 247)
        Me.DescTextBox.Name = "DescTextBox"
        Me.DescTextBox.Size = New System.Drawing.Size(181, 20)
        Me.DescTextBox.TabIndex = 6
        Me.ToolTip.SetToolTip(Me.DescTextBox, "Enter the string that appears at the top of the column, and which describes the c" & _
                "ontents of the column to the typical user at your site")
        '
        'WidthTextBox
        '
        Me.WidthTextBox.Enabled = False
        Me.WidthTextBox.Location = New System.Drawing.Point(345, 247)
        Me.WidthTextBox.Name = "WidthTextBox"
        Me.WidthTextBox.Size = New System.Drawing.Size(70, 20)
        Me.WidthTextBox.TabIndex = 7
        Me.ToolTip.SetToolTip(Me.WidthTextBox, "The width of the column as it appears in the interface, in pixels.")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(342, 230)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Width:"
        '
        'AddBtn
        '
        Me.AddBtn.Location = New System.Drawing.Point(420, 19)
        Me.AddBtn.Name = "AddBtn"
        Me.AddBtn.Size = New System.Drawing.Size(58, 23)
        Me.AddBtn.TabIndex = 9
        Me.AddBtn.Text = "Add"
        Me.ToolTip.SetToolTip(Me.AddBtn, "Click to add another Eclipse column to the list")
        Me.AddBtn.UseVisualStyleBackColor = True
        '
        'RemoveBtn
        '
        Me.RemoveBtn.Enabled = False
        Me.RemoveBtn.Location = New System.Drawing.Point(420, 48)
        Me.RemoveBtn.Name = "RemoveBtn"
        Me.RemoveBtn.Size = New System.Drawing.Size(58, 23)
        Me.RemoveBtn.TabIndex = 10
        Me.RemoveBtn.Text = "Remove"
        Me.ToolTip.SetToolTip(Me.RemoveBtn, "Click to remove the selected Eclipse column from the list")
        Me.RemoveBtn.UseVisualStyleBackColor = True
        '
        'UpBtn
        '
        Me.UpBtn.Enabled = False
        Me.UpBtn.Location = New System.Drawing.Point(420, 97)
        Me.UpBtn.Name = "UpBtn"
        Me.UpBtn.Size = New System.Drawing.Size(58, 23)
        Me.UpBtn.TabIndex = 11
        Me.UpBtn.Text = "Up"
        Me.ToolTip.SetToolTip(Me.UpBtn, "Click to move the selected Eclipse column up")
        Me.UpBtn.UseVisualStyleBackColor = True
        '
        'DownBtn
        '
        Me.DownBtn.Enabled = False
        Me.DownBtn.Location = New System.Drawing.Point(420, 126)
        Me.DownBtn.Name = "DownBtn"
        Me.DownBtn.Size = New System.Drawing.Size(58, 23)
        Me.DownBtn.TabIndex = 12
        Me.DownBtn.Text = "Down"
        Me.ToolTip.SetToolTip(Me.DownBtn, "Click to move the selected Eclipse column down")
        Me.DownBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TypeFreelyRB)
        Me.GroupBox1.Controls.Add(Me.ChooseFromRB)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.DownBtn)
        Me.GroupBox1.Controls.Add(Me.WidthTextBox)
        Me.GroupBox1.Controls.Add(Me.ColumnLayoutListView)
        Me.GroupBox1.Controls.Add(Me.DescTextBox)
        Me.GroupBox1.Controls.Add(Me.UpBtn)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.AddBtn)
        Me.GroupBox1.Controls.Add(Me.FieldCombo)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.RemoveBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(513, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(494, 300)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Column Layout"
        '
        'TypeFreelyRB
        '
        Me.TypeFreelyRB.AutoSize = True
        Me.TypeFreelyRB.Enabled = False
        Me.TypeFreelyRB.Location = New System.Drawing.Point(158, 273)
        Me.TypeFreelyRB.Name = "TypeFreelyRB"
        Me.TypeFreelyRB.Size = New System.Drawing.Size(66, 17)
        Me.TypeFreelyRB.TabIndex = 14
        Me.TypeFreelyRB.TabStop = True
        Me.TypeFreelyRB.Text = "Free text"
        Me.ToolTip.SetToolTip(Me.TypeFreelyRB, "Select this option to allow the user to freely type in text in the chosen Eclipse" & _
                " column.")
        Me.TypeFreelyRB.UseVisualStyleBackColor = True
        '
        'ChooseFromRB
        '
        Me.ChooseFromRB.AutoSize = True
        Me.ChooseFromRB.Enabled = False
        Me.ChooseFromRB.Location = New System.Drawing.Point(11, 273)
        Me.ChooseFromRB.Name = "ChooseFromRB"
        Me.ChooseFromRB.Size = New System.Drawing.Size(105, 17)
        Me.ChooseFromRB.TabIndex = 13
        Me.ChooseFromRB.TabStop = True
        Me.ChooseFromRB.Text = "Fixed field strings"
        Me.ToolTip.SetToolTip(Me.ChooseFromRB, "Select this to restrict the values the user can enter into an Eclipse column.")
        Me.ChooseFromRB.UseVisualStyleBackColor = True
        '
        'MutuallyExclusive
        '
        Me.MutuallyExclusive.AutoSize = True
        Me.MutuallyExclusive.Location = New System.Drawing.Point(158, 122)
        Me.MutuallyExclusive.Name = "MutuallyExclusive"
        Me.MutuallyExclusive.Size = New System.Drawing.Size(215, 17)
        Me.MutuallyExclusive.TabIndex = 19
        Me.MutuallyExclusive.Text = "Strings are mutually exclusive in Session"
        Me.ToolTip.SetToolTip(Me.MutuallyExclusive, "Tick this if you wish each string in the string list to be selectable only once i" & _
                "n a Session. If another trial has the same field, it will automatically be cleare" & _
                "d.")
        Me.MutuallyExclusive.UseVisualStyleBackColor = True
        '
        'EditValueTB
        '
        Me.EditValueTB.Location = New System.Drawing.Point(158, 96)
        Me.EditValueTB.Name = "EditValueTB"
        Me.EditValueTB.Size = New System.Drawing.Size(256, 20)
        Me.EditValueTB.TabIndex = 18
        Me.ToolTip.SetToolTip(Me.EditValueTB, "Use this edit box to edit the strings from the string list")
        '
        'RemoveFieldBtn
        '
        Me.RemoveFieldBtn.Location = New System.Drawing.Point(420, 48)
        Me.RemoveFieldBtn.Name = "RemoveFieldBtn"
        Me.RemoveFieldBtn.Size = New System.Drawing.Size(58, 23)
        Me.RemoveFieldBtn.TabIndex = 17
        Me.RemoveFieldBtn.Text = "Remove"
        Me.ToolTip.SetToolTip(Me.RemoveFieldBtn, "Remove the chosen string from the string list")
        Me.RemoveFieldBtn.UseVisualStyleBackColor = True
        '
        'AddFieldBtn
        '
        Me.AddFieldBtn.Location = New System.Drawing.Point(420, 19)
        Me.AddFieldBtn.Name = "AddFieldBtn"
        Me.AddFieldBtn.Size = New System.Drawing.Size(58, 23)
        Me.AddFieldBtn.TabIndex = 16
        Me.AddFieldBtn.Text = "Add"
        Me.ToolTip.SetToolTip(Me.AddFieldBtn, "Add another string to the string list")
        Me.AddFieldBtn.UseVisualStyleBackColor = True
        '
        'ChooseFromLB
        '
        Me.ChooseFromLB.FormattingEnabled = True
        Me.ChooseFromLB.Location = New System.Drawing.Point(158, 19)
        Me.ChooseFromLB.Name = "ChooseFromLB"
        Me.ChooseFromLB.Size = New System.Drawing.Size(256, 69)
        Me.ChooseFromLB.TabIndex = 15
        Me.ToolTip.SetToolTip(Me.ChooseFromLB, "The list contains the allowed strings for the fields in the selected column. The " & _
                "user will only be able to enter these strings.")
        '
        'ForcePlateGroupBox
        '
        Me.ForcePlateGroupBox.Controls.Add(Me.FPColourBtn)
        Me.ForcePlateGroupBox.Controls.Add(Me.Label6)
        Me.ForcePlateGroupBox.Controls.Add(Me.FPDescTextBox)
        Me.ForcePlateGroupBox.Controls.Add(Me.Label5)
        Me.ForcePlateGroupBox.Controls.Add(Me.Label1)
        Me.ForcePlateGroupBox.Controls.Add(Me.StrikeTypeCombo)
        Me.ForcePlateGroupBox.Enabled = False
        Me.ForcePlateGroupBox.Location = New System.Drawing.Point(513, 467)
        Me.ForcePlateGroupBox.Name = "ForcePlateGroupBox"
        Me.ForcePlateGroupBox.Size = New System.Drawing.Size(494, 61)
        Me.ForcePlateGroupBox.TabIndex = 14
        Me.ForcePlateGroupBox.TabStop = False
        Me.ForcePlateGroupBox.Text = "Force Plates"
        '
        'FPColourBtn
        '
        Me.FPColourBtn.Location = New System.Drawing.Point(250, 33)
        Me.FPColourBtn.Name = "FPColourBtn"
        Me.FPColourBtn.Size = New System.Drawing.Size(55, 23)
        Me.FPColourBtn.TabIndex = 5
        Me.ToolTip.SetToolTip(Me.FPColourBtn, "Choose the background colour of the strike type as it appears in the interface.")
        Me.FPColourBtn.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(247, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Colour:"
        '
        'FPDescTextBox
        '
        Me.FPDescTextBox.Location = New System.Drawing.Point(138, 34)
        Me.FPDescTextBox.Name = "FPDescTextBox"
        Me.FPDescTextBox.Size = New System.Drawing.Size(106, 20)
        Me.FPDescTextBox.TabIndex = 3
        Me.ToolTip.SetToolTip(Me.FPDescTextBox, "Enter the string that will describe the strike type in the Eclipse interface.")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(138, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Descriptor:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Strike type:"
        '
        'StrikeTypeCombo
        '
        Me.StrikeTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StrikeTypeCombo.FormattingEnabled = True
        Me.StrikeTypeCombo.Location = New System.Drawing.Point(11, 34)
        Me.StrikeTypeCombo.Name = "StrikeTypeCombo"
        Me.StrikeTypeCombo.Size = New System.Drawing.Size(121, 21)
        Me.StrikeTypeCombo.TabIndex = 0
        Me.ToolTip.SetToolTip(Me.StrikeTypeCombo, "Select the force plate strike type you wish to edit")
        '
        'FixedFieldGroupBox
        '
        Me.FixedFieldGroupBox.Controls.Add(Me.Label8)
        Me.FixedFieldGroupBox.Controls.Add(Me.Label7)
        Me.FixedFieldGroupBox.Controls.Add(Me.ChooseFromLB)
        Me.FixedFieldGroupBox.Controls.Add(Me.MutuallyExclusive)
        Me.FixedFieldGroupBox.Controls.Add(Me.EditValueTB)
        Me.FixedFieldGroupBox.Controls.Add(Me.AddFieldBtn)
        Me.FixedFieldGroupBox.Controls.Add(Me.RemoveFieldBtn)
        Me.FixedFieldGroupBox.Enabled = False
        Me.FixedFieldGroupBox.Location = New System.Drawing.Point(513, 313)
        Me.FixedFieldGroupBox.Name = "FixedFieldGroupBox"
        Me.FixedFieldGroupBox.Size = New System.Drawing.Size(494, 148)
        Me.FixedFieldGroupBox.TabIndex = 20
        Me.FixedFieldGroupBox.TabStop = False
        Me.FixedFieldGroupBox.Text = "Edit Fixed Field Strings"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(100, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "String list:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(95, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "String edit:"
        '
        'TopCB
        '
        Me.TopCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TopCB.FormattingEnabled = True
        Me.TopCB.Location = New System.Drawing.Point(372, 52)
        Me.TopCB.Name = "TopCB"
        Me.TopCB.Size = New System.Drawing.Size(110, 21)
        Me.TopCB.TabIndex = 6
        Me.ToolTip.SetToolTip(Me.TopCB, "Default name for the Top Level of the Eclipse hierarchy")
        '
        'IntermediateCB
        '
        Me.IntermediateCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IntermediateCB.FormattingEnabled = True
        Me.IntermediateCB.Location = New System.Drawing.Point(372, 79)
        Me.IntermediateCB.Name = "IntermediateCB"
        Me.IntermediateCB.Size = New System.Drawing.Size(110, 21)
        Me.IntermediateCB.TabIndex = 13
        Me.ToolTip.SetToolTip(Me.IntermediateCB, "Default name for the intermediate level of the Eclipse hierarchy")
        '
        'SessionCB
        '
        Me.SessionCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SessionCB.FormattingEnabled = True
        Me.SessionCB.Location = New System.Drawing.Point(372, 106)
        Me.SessionCB.Name = "SessionCB"
        Me.SessionCB.Size = New System.Drawing.Size(110, 21)
        Me.SessionCB.TabIndex = 14
        Me.ToolTip.SetToolTip(Me.SessionCB, "Default name for the Session level")
        '
        'TrialCB
        '
        Me.TrialCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TrialCB.FormattingEnabled = True
        Me.TrialCB.Location = New System.Drawing.Point(372, 133)
        Me.TrialCB.Name = "TrialCB"
        Me.TrialCB.Size = New System.Drawing.Size(110, 21)
        Me.TrialCB.TabIndex = 15
        Me.ToolTip.SetToolTip(Me.TrialCB, "Default name for the Trial node")
        '
        'ReportCB
        '
        Me.ReportCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReportCB.FormattingEnabled = True
        Me.ReportCB.Location = New System.Drawing.Point(372, 160)
        Me.ReportCB.Name = "ReportCB"
        Me.ReportCB.Size = New System.Drawing.Size(110, 21)
        Me.ReportCB.TabIndex = 16
        Me.ToolTip.SetToolTip(Me.ReportCB, "Default name for the Polygon report node")
        '
        'SubjectCB
        '
        Me.SubjectCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SubjectCB.FormattingEnabled = True
        Me.SubjectCB.Location = New System.Drawing.Point(372, 187)
        Me.SubjectCB.Name = "SubjectCB"
        Me.SubjectCB.Size = New System.Drawing.Size(110, 21)
        Me.SubjectCB.TabIndex = 22
        Me.ToolTip.SetToolTip(Me.SubjectCB, "Default name for the Subject node")
        '
        'SubjectTB
        '
        Me.SubjectTB.Location = New System.Drawing.Point(85, 187)
        Me.SubjectTB.Name = "SubjectTB"
        Me.SubjectTB.Size = New System.Drawing.Size(280, 20)
        Me.SubjectTB.TabIndex = 21
        Me.ToolTip.SetToolTip(Me.SubjectTB, "Accepted subject node names, comma separated")
        '
        'ReportTB
        '
        Me.ReportTB.Location = New System.Drawing.Point(85, 160)
        Me.ReportTB.Name = "ReportTB"
        Me.ReportTB.Size = New System.Drawing.Size(280, 20)
        Me.ReportTB.TabIndex = 12
        Me.ToolTip.SetToolTip(Me.ReportTB, "Accepted report level node names, comma separated")
        '
        'TrialTB
        '
        Me.TrialTB.Location = New System.Drawing.Point(85, 133)
        Me.TrialTB.Name = "TrialTB"
        Me.TrialTB.Size = New System.Drawing.Size(280, 20)
        Me.TrialTB.TabIndex = 11
        Me.ToolTip.SetToolTip(Me.TrialTB, "Accepted trial level node names, comma separated")
        '
        'SessionTB
        '
        Me.SessionTB.Location = New System.Drawing.Point(85, 106)
        Me.SessionTB.Name = "SessionTB"
        Me.SessionTB.Size = New System.Drawing.Size(280, 20)
        Me.SessionTB.TabIndex = 10
        Me.ToolTip.SetToolTip(Me.SessionTB, "Accepted session level node names, comma separated")
        '
        'IntermediateTB
        '
        Me.IntermediateTB.Location = New System.Drawing.Point(85, 79)
        Me.IntermediateTB.Name = "IntermediateTB"
        Me.IntermediateTB.Size = New System.Drawing.Size(280, 20)
        Me.IntermediateTB.TabIndex = 9
        Me.ToolTip.SetToolTip(Me.IntermediateTB, "Accepted intermediate level node names, comma separated")
        '
        'TopTB
        '
        Me.TopTB.Location = New System.Drawing.Point(85, 52)
        Me.TopTB.Name = "TopTB"
        Me.TopTB.Size = New System.Drawing.Size(280, 20)
        Me.TopTB.TabIndex = 6
        Me.ToolTip.SetToolTip(Me.TopTB, "Accepted top level node names, comma separated")
        '
        'WalkwayTextureBtn
        '
        Me.WalkwayTextureBtn.Location = New System.Drawing.Point(449, 71)
        Me.WalkwayTextureBtn.Name = "WalkwayTextureBtn"
        Me.WalkwayTextureBtn.Size = New System.Drawing.Size(29, 20)
        Me.WalkwayTextureBtn.TabIndex = 14
        Me.WalkwayTextureBtn.Text = "..."
        Me.ToolTip.SetToolTip(Me.WalkwayTextureBtn, "Browse for the walkway texture file")
        Me.WalkwayTextureBtn.UseVisualStyleBackColor = True
        '
        'WalkwayTextureTB
        '
        Me.WalkwayTextureTB.Location = New System.Drawing.Point(125, 72)
        Me.WalkwayTextureTB.Name = "WalkwayTextureTB"
        Me.WalkwayTextureTB.Size = New System.Drawing.Size(318, 20)
        Me.WalkwayTextureTB.TabIndex = 13
        Me.ToolTip.SetToolTip(Me.WalkwayTextureTB, "An image file used for the texture of the walkway in the Eclipse 3D workspace use" & _
                "d to visualize a subject")
        '
        'FloorTextureBtn
        '
        Me.FloorTextureBtn.Location = New System.Drawing.Point(449, 45)
        Me.FloorTextureBtn.Name = "FloorTextureBtn"
        Me.FloorTextureBtn.Size = New System.Drawing.Size(29, 20)
        Me.FloorTextureBtn.TabIndex = 11
        Me.FloorTextureBtn.Text = "..."
        Me.ToolTip.SetToolTip(Me.FloorTextureBtn, "Browse for the floor texture file")
        Me.FloorTextureBtn.UseVisualStyleBackColor = True
        '
        'FloorTextureTB
        '
        Me.FloorTextureTB.Location = New System.Drawing.Point(125, 46)
        Me.FloorTextureTB.Name = "FloorTextureTB"
        Me.FloorTextureTB.Size = New System.Drawing.Size(318, 20)
        Me.FloorTextureTB.TabIndex = 10
        Me.ToolTip.SetToolTip(Me.FloorTextureTB, "An image file used for the texture of the floor in the Eclipse 3D workspace used " & _
                "to visualize a subject")
        '
        'WallTextureBtn
        '
        Me.WallTextureBtn.Location = New System.Drawing.Point(449, 19)
        Me.WallTextureBtn.Name = "WallTextureBtn"
        Me.WallTextureBtn.Size = New System.Drawing.Size(29, 20)
        Me.WallTextureBtn.TabIndex = 8
        Me.WallTextureBtn.Text = "..."
        Me.ToolTip.SetToolTip(Me.WallTextureBtn, "Browse for the wall texture file")
        Me.WallTextureBtn.UseVisualStyleBackColor = True
        '
        'WallTextureTB
        '
        Me.WallTextureTB.Location = New System.Drawing.Point(125, 20)
        Me.WallTextureTB.Name = "WallTextureTB"
        Me.WallTextureTB.Size = New System.Drawing.Size(318, 20)
        Me.WallTextureTB.TabIndex = 7
        Me.ToolTip.SetToolTip(Me.WallTextureTB, "An image file used for the texture of the walls in the Eclipse 3D workspace used " & _
                "to visualize a subject")
        '
        'Version1TB
        '
        Me.Version1TB.Location = New System.Drawing.Point(153, 25)
        Me.Version1TB.Name = "Version1TB"
        Me.Version1TB.Size = New System.Drawing.Size(110, 20)
        Me.Version1TB.TabIndex = 24
        Me.ToolTip.SetToolTip(Me.Version1TB, "Accepted top level node names, comma separated")
        '
        'Version2TB
        '
        Me.Version2TB.Location = New System.Drawing.Point(372, 25)
        Me.Version2TB.Name = "Version2TB"
        Me.Version2TB.Size = New System.Drawing.Size(110, 20)
        Me.Version2TB.TabIndex = 27
        Me.ToolTip.SetToolTip(Me.Version2TB, "Accepted top level node names, comma separated")
        '
        'Version3TB
        '
        Me.Version3TB.Location = New System.Drawing.Point(153, 51)
        Me.Version3TB.Name = "Version3TB"
        Me.Version3TB.Size = New System.Drawing.Size(110, 20)
        Me.Version3TB.TabIndex = 31
        Me.ToolTip.SetToolTip(Me.Version3TB, "Accepted top level node names, comma separated")
        '
        'Version4TB
        '
        Me.Version4TB.Location = New System.Drawing.Point(372, 51)
        Me.Version4TB.Name = "Version4TB"
        Me.Version4TB.Size = New System.Drawing.Size(110, 20)
        Me.Version4TB.TabIndex = 33
        Me.ToolTip.SetToolTip(Me.Version4TB, "Accepted top level node names, comma separated")
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.SubjectCB)
        Me.GroupBox4.Controls.Add(Me.SubjectTB)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.ReportCB)
        Me.GroupBox4.Controls.Add(Me.TrialCB)
        Me.GroupBox4.Controls.Add(Me.SessionCB)
        Me.GroupBox4.Controls.Add(Me.IntermediateCB)
        Me.GroupBox4.Controls.Add(Me.ReportTB)
        Me.GroupBox4.Controls.Add(Me.TrialTB)
        Me.GroupBox4.Controls.Add(Me.SessionTB)
        Me.GroupBox4.Controls.Add(Me.IntermediateTB)
        Me.GroupBox4.Controls.Add(Me.TopCB)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.TopTB)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(494, 217)
        Me.GroupBox4.TabIndex = 22
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Node names in Eclipse hierarchy"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 190)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(46, 13)
        Me.Label17.TabIndex = 23
        Me.Label17.Text = "Subject:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 163)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(42, 13)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "Report:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 136)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(30, 13)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "Trial:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 109)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(47, 13)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Session:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 82)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(68, 13)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Intermediate:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(369, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(44, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Default:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(91, 28)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(218, 13)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "Recognized node names, comma separated:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 55)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(54, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Top level:"
        '
        'ExternalPathGroupBox
        '
        Me.ExternalPathGroupBox.Controls.Add(Me.WalkwayTextureBtn)
        Me.ExternalPathGroupBox.Controls.Add(Me.WalkwayTextureTB)
        Me.ExternalPathGroupBox.Controls.Add(Me.Label20)
        Me.ExternalPathGroupBox.Controls.Add(Me.FloorTextureBtn)
        Me.ExternalPathGroupBox.Controls.Add(Me.FloorTextureTB)
        Me.ExternalPathGroupBox.Controls.Add(Me.Label19)
        Me.ExternalPathGroupBox.Controls.Add(Me.WallTextureBtn)
        Me.ExternalPathGroupBox.Controls.Add(Me.WallTextureTB)
        Me.ExternalPathGroupBox.Controls.Add(Me.Label18)
        Me.ExternalPathGroupBox.Location = New System.Drawing.Point(12, 365)
        Me.ExternalPathGroupBox.Name = "ExternalPathGroupBox"
        Me.ExternalPathGroupBox.Size = New System.Drawing.Size(494, 96)
        Me.ExternalPathGroupBox.TabIndex = 23
        Me.ExternalPathGroupBox.TabStop = False
        Me.ExternalPathGroupBox.Text = "Paths to external files"
        Me.ExternalPathGroupBox.Visible = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(28, 75)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(89, 13)
        Me.Label20.TabIndex = 12
        Me.Label20.Text = "Walkway texture:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(51, 49)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(68, 13)
        Me.Label19.TabIndex = 9
        Me.Label19.Text = "Floor texture:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(51, 23)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(66, 13)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "Wall texture:"
        '
        'C3DVersionGroupBox
        '
        Me.C3DVersionGroupBox.Controls.Add(Me.Label25)
        Me.C3DVersionGroupBox.Controls.Add(Me.Version4TB)
        Me.C3DVersionGroupBox.Controls.Add(Me.Label21)
        Me.C3DVersionGroupBox.Controls.Add(Me.Version3TB)
        Me.C3DVersionGroupBox.Controls.Add(Me.Label24)
        Me.C3DVersionGroupBox.Controls.Add(Me.Version2TB)
        Me.C3DVersionGroupBox.Controls.Add(Me.Label23)
        Me.C3DVersionGroupBox.Controls.Add(Me.Label22)
        Me.C3DVersionGroupBox.Controls.Add(Me.Version1TB)
        Me.C3DVersionGroupBox.Location = New System.Drawing.Point(13, 235)
        Me.C3DVersionGroupBox.Name = "C3DVersionGroupBox"
        Me.C3DVersionGroupBox.Size = New System.Drawing.Size(494, 87)
        Me.C3DVersionGroupBox.TabIndex = 24
        Me.C3DVersionGroupBox.TabStop = False
        Me.C3DVersionGroupBox.Text = "C3D Version Labels"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(282, 54)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(83, 13)
        Me.Label25.TabIndex = 34
        Me.Label25.Text = "Version 4 Label:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(64, 54)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(83, 13)
        Me.Label21.TabIndex = 32
        Me.Label21.Text = "Version 3 Label:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(282, 28)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(83, 13)
        Me.Label24.TabIndex = 30
        Me.Label24.Text = "Version 2 Label:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(258, 71)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(0, 13)
        Me.Label23.TabIndex = 26
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(64, 28)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(83, 13)
        Me.Label22.TabIndex = 25
        Me.Label22.Text = "Version 1 Label:"
        '
        'PreferencesDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(1018, 574)
        Me.Controls.Add(Me.C3DVersionGroupBox)
        Me.Controls.Add(Me.ExternalPathGroupBox)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.FixedFieldGroupBox)
        Me.Controls.Add(Me.ForcePlateGroupBox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PreferencesDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Preferences"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ForcePlateGroupBox.ResumeLayout(False)
        Me.ForcePlateGroupBox.PerformLayout()
        Me.FixedFieldGroupBox.ResumeLayout(False)
        Me.FixedFieldGroupBox.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ExternalPathGroupBox.ResumeLayout(False)
        Me.ExternalPathGroupBox.PerformLayout()
        Me.C3DVersionGroupBox.ResumeLayout(False)
        Me.C3DVersionGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ColumnLayoutListView As System.Windows.Forms.ListView
    Friend WithEvents Column As System.Windows.Forms.ColumnHeader
    Friend WithEvents Field As System.Windows.Forms.ColumnHeader
    Friend WithEvents Width As System.Windows.Forms.ColumnHeader
    Friend WithEvents Descriptor As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AddBtn As System.Windows.Forms.Button
    Friend WithEvents RemoveBtn As System.Windows.Forms.Button
    Friend WithEvents UpBtn As System.Windows.Forms.Button
    Friend WithEvents DownBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ForcePlateGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FPColourBtn As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FPDescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StrikeTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ChooseFromRB As System.Windows.Forms.RadioButton
    Friend WithEvents ChooseFromLB As System.Windows.Forms.ListBox
    Friend WithEvents TypeFreelyRB As System.Windows.Forms.RadioButton
    Friend WithEvents RemoveFieldBtn As System.Windows.Forms.Button
    Friend WithEvents AddFieldBtn As System.Windows.Forms.Button
    Friend WithEvents EditValueTB As System.Windows.Forms.TextBox
    Friend WithEvents MutuallyExclusive As System.Windows.Forms.CheckBox
    Friend WithEvents FixedFieldGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ReportCB As System.Windows.Forms.ComboBox
    Friend WithEvents TrialCB As System.Windows.Forms.ComboBox
    Friend WithEvents SessionCB As System.Windows.Forms.ComboBox
    Friend WithEvents IntermediateCB As System.Windows.Forms.ComboBox
    Friend WithEvents ReportTB As System.Windows.Forms.TextBox
    Friend WithEvents TrialTB As System.Windows.Forms.TextBox
    Friend WithEvents SessionTB As System.Windows.Forms.TextBox
    Friend WithEvents IntermediateTB As System.Windows.Forms.TextBox
    Friend WithEvents TopCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TopTB As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents SubjectCB As System.Windows.Forms.ComboBox
    Friend WithEvents SubjectTB As System.Windows.Forms.TextBox
    Friend WithEvents ExternalPathGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents WalkwayTextureBtn As System.Windows.Forms.Button
    Friend WithEvents WalkwayTextureTB As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents FloorTextureBtn As System.Windows.Forms.Button
    Friend WithEvents FloorTextureTB As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents WallTextureBtn As System.Windows.Forms.Button
    Friend WithEvents WallTextureTB As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents C3DVersionGroupBox As GroupBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Version3TB As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents Version2TB As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Version1TB As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents Version4TB As System.Windows.Forms.TextBox
End Class
