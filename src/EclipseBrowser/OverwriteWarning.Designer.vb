<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OverwriteWarning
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OverwriteWarning))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.OverwriteLabel = New System.Windows.Forms.Label()
        Me.Symbol1Label = New System.Windows.Forms.Label()
        Me.FileSymbols = New System.Windows.Forms.ImageList(Me.components)
        Me.PSymbolLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.QuestionMarkLabel = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(126, 67)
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
        Me.OK_Button.Text = "Yes"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "No"
        '
        'VersionLabel
        '
        Me.VersionLabel.AutoSize = True
        Me.VersionLabel.Location = New System.Drawing.Point(48, 9)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(158, 13)
        Me.VersionLabel.TabIndex = 1
        Me.VersionLabel.Text = "Restore the TESTING C3D File:"
        '
        'OverwriteLabel
        '
        Me.OverwriteLabel.AutoSize = True
        Me.OverwriteLabel.Location = New System.Drawing.Point(48, 33)
        Me.OverwriteLabel.Name = "OverwriteLabel"
        Me.OverwriteLabel.Size = New System.Drawing.Size(176, 13)
        Me.OverwriteLabel.TabIndex = 2
        Me.OverwriteLabel.Text = "This will overwrite the main C3D file:"
        '
        'Symbol1Label
        '
        Me.Symbol1Label.ImageIndex = 6
        Me.Symbol1Label.ImageList = Me.FileSymbols
        Me.Symbol1Label.Location = New System.Drawing.Point(212, 8)
        Me.Symbol1Label.Name = "Symbol1Label"
        Me.Symbol1Label.Size = New System.Drawing.Size(16, 16)
        Me.Symbol1Label.TabIndex = 3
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
        'PSymbolLabel
        '
        Me.PSymbolLabel.ImageKey = "C3DSymbol12.png"
        Me.PSymbolLabel.ImageList = Me.FileSymbols
        Me.PSymbolLabel.Location = New System.Drawing.Point(230, 32)
        Me.PSymbolLabel.Name = "PSymbolLabel"
        Me.PSymbolLabel.Size = New System.Drawing.Size(16, 16)
        Me.PSymbolLabel.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(48, 75)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(55, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Continue?"
        '
        'QuestionMarkLabel
        '
        Me.QuestionMarkLabel.ImageIndex = 6
        Me.QuestionMarkLabel.Location = New System.Drawing.Point(0, 0)
        Me.QuestionMarkLabel.Name = "QuestionMarkLabel"
        Me.QuestionMarkLabel.Size = New System.Drawing.Size(48, 48)
        Me.QuestionMarkLabel.TabIndex = 8
        '
        'OverwriteWarning
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(284, 108)
        Me.Controls.Add(Me.QuestionMarkLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PSymbolLabel)
        Me.Controls.Add(Me.Symbol1Label)
        Me.Controls.Add(Me.OverwriteLabel)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OverwriteWarning"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Overwrite?"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents OverwriteLabel As System.Windows.Forms.Label
    Friend WithEvents Symbol1Label As System.Windows.Forms.Label
    Friend WithEvents FileSymbols As System.Windows.Forms.ImageList
    Friend WithEvents PSymbolLabel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents QuestionMarkLabel As System.Windows.Forms.Label

End Class
