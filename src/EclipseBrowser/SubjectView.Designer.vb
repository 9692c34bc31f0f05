<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubjectView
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.SubMeasListView = New BrightIdeasSoftware.ObjectListView
        Me.ParamNameCol = New BrightIdeasSoftware.OLVColumn
        Me.GeneralCol = New BrightIdeasSoftware.OLVColumn
        Me.LeftCol = New BrightIdeasSoftware.OLVColumn
        Me.RightCol = New BrightIdeasSoftware.OLVColumn
        Me.Label1 = New System.Windows.Forms.Label
        Me.SubjectNameTB = New System.Windows.Forms.TextBox
        Me.LabellingTemplateTB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.WorkspaceCtrl = New System.Windows.Forms.Integration.ElementHost
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.SubMeasListView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(836, 631)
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
        Me.OK_Button.Text = "OK"
        Me.OK_Button.Visible = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Close"
        '
        'SubMeasListView
        '
        Me.SubMeasListView.AllColumns.Add(Me.ParamNameCol)
        Me.SubMeasListView.AllColumns.Add(Me.GeneralCol)
        Me.SubMeasListView.AllColumns.Add(Me.LeftCol)
        Me.SubMeasListView.AllColumns.Add(Me.RightCol)
        Me.SubMeasListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ParamNameCol, Me.GeneralCol, Me.LeftCol, Me.RightCol})
        Me.SubMeasListView.GridLines = True
        Me.SubMeasListView.Location = New System.Drawing.Point(12, 58)
        Me.SubMeasListView.Name = "SubMeasListView"
        Me.SubMeasListView.ShowGroups = False
        Me.SubMeasListView.Size = New System.Drawing.Size(370, 567)
        Me.SubMeasListView.TabIndex = 1
        Me.SubMeasListView.UseCompatibleStateImageBehavior = False
        Me.SubMeasListView.View = System.Windows.Forms.View.Details
        '
        'ParamNameCol
        '
        Me.ParamNameCol.AspectName = "Name"
        Me.ParamNameCol.FillsFreeSpace = True
        Me.ParamNameCol.Text = "Parameter name"
        Me.ParamNameCol.Width = 130
        '
        'GeneralCol
        '
        Me.GeneralCol.AspectName = "ValueGeneral"
        Me.GeneralCol.Text = "General"
        '
        'LeftCol
        '
        Me.LeftCol.AspectName = "ValueLeft"
        Me.LeftCol.Text = "Left"
        '
        'RightCol
        '
        Me.RightCol.AspectName = "ValueRight"
        Me.RightCol.Text = "Right"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Subject name:"
        '
        'SubjectNameTB
        '
        Me.SubjectNameTB.Location = New System.Drawing.Point(132, 6)
        Me.SubjectNameTB.Name = "SubjectNameTB"
        Me.SubjectNameTB.ReadOnly = True
        Me.SubjectNameTB.Size = New System.Drawing.Size(250, 20)
        Me.SubjectNameTB.TabIndex = 3
        '
        'LabellingTemplateTB
        '
        Me.LabellingTemplateTB.Location = New System.Drawing.Point(132, 32)
        Me.LabellingTemplateTB.Name = "LabellingTemplateTB"
        Me.LabellingTemplateTB.ReadOnly = True
        Me.LabellingTemplateTB.Size = New System.Drawing.Size(250, 20)
        Me.LabellingTemplateTB.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Labelling template:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.WorkspaceCtrl)
        Me.Panel1.Location = New System.Drawing.Point(388, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(594, 619)
        Me.Panel1.TabIndex = 6
        '
        'WorkspaceCtrl
        '
        Me.WorkspaceCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkspaceCtrl.Location = New System.Drawing.Point(0, 0)
        Me.WorkspaceCtrl.Name = "WorkspaceCtrl"
        Me.WorkspaceCtrl.Size = New System.Drawing.Size(594, 619)
        Me.WorkspaceCtrl.TabIndex = 2
        Me.WorkspaceCtrl.Child = Nothing
        '
        'SubjectView
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(994, 672)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabellingTemplateTB)
        Me.Controls.Add(Me.SubjectNameTB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SubMeasListView)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SubjectView"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Subject View"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.SubMeasListView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents SubMeasListView As BrightIdeasSoftware.ObjectListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SubjectNameTB As System.Windows.Forms.TextBox
    Friend WithEvents LabellingTemplateTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ParamNameCol As BrightIdeasSoftware.OLVColumn
    Friend WithEvents GeneralCol As BrightIdeasSoftware.OLVColumn
    Friend WithEvents LeftCol As BrightIdeasSoftware.OLVColumn
    Friend WithEvents RightCol As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents WorkspaceCtrl As System.Windows.Forms.Integration.ElementHost

End Class
