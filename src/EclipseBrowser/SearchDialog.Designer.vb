<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchDialog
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
        Me.SchemeLabel = New System.Windows.Forms.Label()
        Me.SchemeCombo = New System.Windows.Forms.ComboBox()
        Me.NewNameTB = New System.Windows.Forms.TextBox()
        Me.NewSchemeBtn = New System.Windows.Forms.Button()
        Me.EntryListView = New System.Windows.Forms.ListView()
        Me.EntryLabel = New System.Windows.Forms.Label()
        Me.AndOrCombo = New System.Windows.Forms.ComboBox()
        Me.GroupCombo = New System.Windows.Forms.ComboBox()
        Me.ItemCombo = New System.Windows.Forms.ComboBox()
        Me.ComparisonLabel = New System.Windows.Forms.Label()
        Me.ComparisonCombo = New System.Windows.Forms.ComboBox()
        Me.ValueTB = New System.Windows.Forms.TextBox()
        Me.FunctionsLabel = New System.Windows.Forms.Label()
        Me.Func1Combo = New System.Windows.Forms.ComboBox()
        Me.Func2Combo = New System.Windows.Forms.ComboBox()
        Me.EventsLabel = New System.Windows.Forms.Label()
        Me.StartEventCombo = New System.Windows.Forms.ComboBox()
        Me.EndEventCombo = New System.Windows.Forms.ComboBox()
        Me.AddBtn = New System.Windows.Forms.Button()
        Me.AddToGroupBtn = New System.Windows.Forms.Button()
        Me.ChangeBtn = New System.Windows.Forms.Button()
        Me.RemoveBtn = New System.Windows.Forms.Button()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.GroupColumn = New System.Windows.Forms.ColumnHeader()
        Me.AndOrColumn = New System.Windows.Forms.ColumnHeader()
        Me.ItemColumn = New System.Windows.Forms.ColumnHeader()
        Me.ComparisonColumn = New System.Windows.Forms.ColumnHeader()
        Me.ValueColumn = New System.Windows.Forms.ColumnHeader()
        Me.FunctionsColumn = New System.Windows.Forms.ColumnHeader()
        Me.EventsColumn = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'SchemeLabel
        '
        Me.SchemeLabel.AutoSize = True
        Me.SchemeLabel.Location = New System.Drawing.Point(12, 15)
        Me.SchemeLabel.Name = "SchemeLabel"
        Me.SchemeLabel.Size = New System.Drawing.Size(80, 13)
        Me.SchemeLabel.Text = "Search scheme:"
        Me.SchemeLabel.TabIndex = 0
        '
        'SchemeCombo
        '
        Me.SchemeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SchemeCombo.FormattingEnabled = True
        Me.SchemeCombo.Location = New System.Drawing.Point(104, 12)
        Me.SchemeCombo.Name = "SchemeCombo"
        Me.SchemeCombo.Size = New System.Drawing.Size(196, 21)
        Me.SchemeCombo.TabIndex = 1
        '
        'NewNameTB
        '
        Me.NewNameTB.Location = New System.Drawing.Point(330, 12)
        Me.NewNameTB.Name = "NewNameTB"
        Me.NewNameTB.Size = New System.Drawing.Size(200, 20)
        Me.NewNameTB.TabIndex = 2
        '
        'NewSchemeBtn
        '
        Me.NewSchemeBtn.Location = New System.Drawing.Point(540, 10)
        Me.NewSchemeBtn.Name = "NewSchemeBtn"
        Me.NewSchemeBtn.Size = New System.Drawing.Size(88, 23)
        Me.NewSchemeBtn.Text = "New scheme"
        Me.NewSchemeBtn.UseVisualStyleBackColor = True
        Me.NewSchemeBtn.TabIndex = 3
        '
        'EntryListView
        '
        Me.EntryListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.GroupColumn, Me.AndOrColumn, Me.ItemColumn, Me.ComparisonColumn, Me.ValueColumn, Me.FunctionsColumn, Me.EventsColumn})
        Me.EntryListView.FullRowSelect = True
        Me.EntryListView.HideSelection = False
        Me.EntryListView.Location = New System.Drawing.Point(12, 40)
        Me.EntryListView.MultiSelect = False
        Me.EntryListView.Name = "EntryListView"
        Me.EntryListView.Size = New System.Drawing.Size(616, 180)
        Me.EntryListView.UseCompatibleStateImageBehavior = False
        Me.EntryListView.View = System.Windows.Forms.View.Details
        Me.EntryListView.TabIndex = 4
        '
        'GroupColumn
        '
        Me.GroupColumn.Text = "Group"
        Me.GroupColumn.Width = 40
        '
        'AndOrColumn
        '
        Me.AndOrColumn.Text = "And/Or"
        Me.AndOrColumn.Width = 50
        '
        'ItemColumn
        '
        Me.ItemColumn.Text = "Item"
        Me.ItemColumn.Width = 160
        '
        'ComparisonColumn
        '
        Me.ComparisonColumn.Text = "Comparison"
        Me.ComparisonColumn.Width = 80
        '
        'ValueColumn
        '
        Me.ValueColumn.Text = "Value"
        Me.ValueColumn.Width = 80
        '
        'FunctionsColumn
        '
        Me.FunctionsColumn.Text = "Functions"
        Me.FunctionsColumn.Width = 65
        '
        'EventsColumn
        '
        Me.EventsColumn.Text = "Events"
        Me.EventsColumn.Width = 135
        '
        'EntryLabel
        '
        Me.EntryLabel.AutoSize = True
        Me.EntryLabel.Location = New System.Drawing.Point(12, 233)
        Me.EntryLabel.Name = "EntryLabel"
        Me.EntryLabel.Size = New System.Drawing.Size(34, 13)
        Me.EntryLabel.Text = "Entry:"
        Me.EntryLabel.TabIndex = 5
        '
        'AndOrCombo
        '
        Me.AndOrCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AndOrCombo.FormattingEnabled = True
        Me.AndOrCombo.Location = New System.Drawing.Point(100, 230)
        Me.AndOrCombo.Name = "AndOrCombo"
        Me.AndOrCombo.Size = New System.Drawing.Size(60, 21)
        Me.AndOrCombo.TabIndex = 6
        '
        'GroupCombo
        '
        Me.GroupCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GroupCombo.FormattingEnabled = True
        Me.GroupCombo.Location = New System.Drawing.Point(170, 230)
        Me.GroupCombo.Name = "GroupCombo"
        Me.GroupCombo.Size = New System.Drawing.Size(170, 21)
        Me.GroupCombo.TabIndex = 7
        '
        'ItemCombo
        '
        Me.ItemCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ItemCombo.FormattingEnabled = True
        Me.ItemCombo.Location = New System.Drawing.Point(350, 230)
        Me.ItemCombo.Name = "ItemCombo"
        Me.ItemCombo.Size = New System.Drawing.Size(220, 21)
        Me.ItemCombo.TabIndex = 8
        '
        'ComparisonLabel
        '
        Me.ComparisonLabel.AutoSize = True
        Me.ComparisonLabel.Location = New System.Drawing.Point(12, 261)
        Me.ComparisonLabel.Name = "ComparisonLabel"
        Me.ComparisonLabel.Size = New System.Drawing.Size(62, 13)
        Me.ComparisonLabel.Text = "Comparison:"
        Me.ComparisonLabel.TabIndex = 9
        '
        'ComparisonCombo
        '
        Me.ComparisonCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComparisonCombo.FormattingEnabled = True
        Me.ComparisonCombo.Location = New System.Drawing.Point(100, 258)
        Me.ComparisonCombo.Name = "ComparisonCombo"
        Me.ComparisonCombo.Size = New System.Drawing.Size(130, 21)
        Me.ComparisonCombo.TabIndex = 10
        '
        'ValueTB
        '
        Me.ValueTB.Location = New System.Drawing.Point(240, 258)
        Me.ValueTB.Name = "ValueTB"
        Me.ValueTB.Size = New System.Drawing.Size(330, 20)
        Me.ValueTB.TabIndex = 11
        '
        'FunctionsLabel
        '
        Me.FunctionsLabel.AutoSize = True
        Me.FunctionsLabel.Location = New System.Drawing.Point(12, 289)
        Me.FunctionsLabel.Name = "FunctionsLabel"
        Me.FunctionsLabel.Size = New System.Drawing.Size(56, 13)
        Me.FunctionsLabel.Text = "Functions:"
        Me.FunctionsLabel.TabIndex = 12
        '
        'Func1Combo
        '
        Me.Func1Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Func1Combo.FormattingEnabled = True
        Me.Func1Combo.Location = New System.Drawing.Point(100, 286)
        Me.Func1Combo.Name = "Func1Combo"
        Me.Func1Combo.Size = New System.Drawing.Size(60, 21)
        Me.Func1Combo.TabIndex = 13
        '
        'Func2Combo
        '
        Me.Func2Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Func2Combo.FormattingEnabled = True
        Me.Func2Combo.Location = New System.Drawing.Point(170, 286)
        Me.Func2Combo.Name = "Func2Combo"
        Me.Func2Combo.Size = New System.Drawing.Size(60, 21)
        Me.Func2Combo.TabIndex = 14
        '
        'EventsLabel
        '
        Me.EventsLabel.AutoSize = True
        Me.EventsLabel.Location = New System.Drawing.Point(240, 289)
        Me.EventsLabel.Name = "EventsLabel"
        Me.EventsLabel.Size = New System.Drawing.Size(43, 13)
        Me.EventsLabel.Text = "Events:"
        Me.EventsLabel.TabIndex = 15
        '
        'StartEventCombo
        '
        Me.StartEventCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StartEventCombo.FormattingEnabled = True
        Me.StartEventCombo.Location = New System.Drawing.Point(290, 286)
        Me.StartEventCombo.Name = "StartEventCombo"
        Me.StartEventCombo.Size = New System.Drawing.Size(135, 21)
        Me.StartEventCombo.TabIndex = 16
        '
        'EndEventCombo
        '
        Me.EndEventCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EndEventCombo.FormattingEnabled = True
        Me.EndEventCombo.Location = New System.Drawing.Point(435, 286)
        Me.EndEventCombo.Name = "EndEventCombo"
        Me.EndEventCombo.Size = New System.Drawing.Size(135, 21)
        Me.EndEventCombo.TabIndex = 17
        '
        'AddBtn
        '
        Me.AddBtn.Location = New System.Drawing.Point(100, 320)
        Me.AddBtn.Name = "AddBtn"
        Me.AddBtn.Size = New System.Drawing.Size(80, 23)
        Me.AddBtn.Text = "Add"
        Me.AddBtn.UseVisualStyleBackColor = True
        Me.AddBtn.TabIndex = 18
        '
        'AddToGroupBtn
        '
        Me.AddToGroupBtn.Location = New System.Drawing.Point(190, 320)
        Me.AddToGroupBtn.Name = "AddToGroupBtn"
        Me.AddToGroupBtn.Size = New System.Drawing.Size(90, 23)
        Me.AddToGroupBtn.Text = "Add to group"
        Me.AddToGroupBtn.UseVisualStyleBackColor = True
        Me.AddToGroupBtn.TabIndex = 19
        '
        'ChangeBtn
        '
        Me.ChangeBtn.Location = New System.Drawing.Point(290, 320)
        Me.ChangeBtn.Name = "ChangeBtn"
        Me.ChangeBtn.Size = New System.Drawing.Size(80, 23)
        Me.ChangeBtn.Text = "Change"
        Me.ChangeBtn.UseVisualStyleBackColor = True
        Me.ChangeBtn.TabIndex = 20
        '
        'RemoveBtn
        '
        Me.RemoveBtn.Location = New System.Drawing.Point(380, 320)
        Me.RemoveBtn.Name = "RemoveBtn"
        Me.RemoveBtn.Size = New System.Drawing.Size(80, 23)
        Me.RemoveBtn.Text = "Remove"
        Me.RemoveBtn.UseVisualStyleBackColor = True
        Me.RemoveBtn.TabIndex = 21
        '
        'SaveBtn
        '
        Me.SaveBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveBtn.Location = New System.Drawing.Point(472, 360)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(75, 23)
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        Me.SaveBtn.TabIndex = 22
        '
        'CloseBtn
        '
        Me.CloseBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseBtn.Location = New System.Drawing.Point(553, 360)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        Me.CloseBtn.TabIndex = 23
        '
        'SearchDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CloseBtn
        Me.ClientSize = New System.Drawing.Size(640, 395)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.SaveBtn)
        Me.Controls.Add(Me.RemoveBtn)
        Me.Controls.Add(Me.ChangeBtn)
        Me.Controls.Add(Me.AddToGroupBtn)
        Me.Controls.Add(Me.AddBtn)
        Me.Controls.Add(Me.EndEventCombo)
        Me.Controls.Add(Me.StartEventCombo)
        Me.Controls.Add(Me.EventsLabel)
        Me.Controls.Add(Me.Func2Combo)
        Me.Controls.Add(Me.Func1Combo)
        Me.Controls.Add(Me.FunctionsLabel)
        Me.Controls.Add(Me.ValueTB)
        Me.Controls.Add(Me.ComparisonCombo)
        Me.Controls.Add(Me.ComparisonLabel)
        Me.Controls.Add(Me.ItemCombo)
        Me.Controls.Add(Me.GroupCombo)
        Me.Controls.Add(Me.AndOrCombo)
        Me.Controls.Add(Me.EntryLabel)
        Me.Controls.Add(Me.EntryListView)
        Me.Controls.Add(Me.NewSchemeBtn)
        Me.Controls.Add(Me.NewNameTB)
        Me.Controls.Add(Me.SchemeCombo)
        Me.Controls.Add(Me.SchemeLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SearchDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Search Schemes"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SchemeLabel As System.Windows.Forms.Label
    Friend WithEvents SchemeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents NewNameTB As System.Windows.Forms.TextBox
    Friend WithEvents NewSchemeBtn As System.Windows.Forms.Button
    Friend WithEvents EntryListView As System.Windows.Forms.ListView
    Friend WithEvents EntryLabel As System.Windows.Forms.Label
    Friend WithEvents AndOrCombo As System.Windows.Forms.ComboBox
    Friend WithEvents GroupCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ItemCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ComparisonLabel As System.Windows.Forms.Label
    Friend WithEvents ComparisonCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ValueTB As System.Windows.Forms.TextBox
    Friend WithEvents FunctionsLabel As System.Windows.Forms.Label
    Friend WithEvents Func1Combo As System.Windows.Forms.ComboBox
    Friend WithEvents Func2Combo As System.Windows.Forms.ComboBox
    Friend WithEvents EventsLabel As System.Windows.Forms.Label
    Friend WithEvents StartEventCombo As System.Windows.Forms.ComboBox
    Friend WithEvents EndEventCombo As System.Windows.Forms.ComboBox
    Friend WithEvents AddBtn As System.Windows.Forms.Button
    Friend WithEvents AddToGroupBtn As System.Windows.Forms.Button
    Friend WithEvents ChangeBtn As System.Windows.Forms.Button
    Friend WithEvents RemoveBtn As System.Windows.Forms.Button
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents GroupColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents AndOrColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ItemColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ComparisonColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ValueColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents FunctionsColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventsColumn As System.Windows.Forms.ColumnHeader

End Class
