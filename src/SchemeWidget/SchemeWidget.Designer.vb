<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SchemeWidget
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SchemeWidget))
        Me.ButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.EditBtn = New System.Windows.Forms.Button()
        Me.NewBtn = New System.Windows.Forms.Button()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.DropDown = New System.Windows.Forms.ComboBox()
        Me.Tipster = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ButtonImages
        '
        Me.ButtonImages.ImageStream = CType(resources.GetObject("ButtonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImages.TransparentColor = System.Drawing.Color.White
        Me.ButtonImages.Images.SetKeyName(0, "Add.png")
        Me.ButtonImages.Images.SetKeyName(1, "Modify.png")
        Me.ButtonImages.Images.SetKeyName(2, "Save.png")
        Me.ButtonImages.Images.SetKeyName(3, "Delete.png")
        Me.ButtonImages.Images.SetKeyName(4, "Cancel.png")
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteBtn.ImageKey = "Delete.png"
        Me.DeleteBtn.ImageList = Me.ButtonImages
        Me.DeleteBtn.Location = New System.Drawing.Point(334, 0)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(21, 21)
        Me.DeleteBtn.TabIndex = 62
        Me.Tipster.SetToolTip(Me.DeleteBtn, "Delete the current selection")
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'EditBtn
        '
        Me.EditBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditBtn.ImageKey = "Modify.png"
        Me.EditBtn.ImageList = Me.ButtonImages
        Me.EditBtn.Location = New System.Drawing.Point(286, 0)
        Me.EditBtn.Name = "EditBtn"
        Me.EditBtn.Size = New System.Drawing.Size(21, 21)
        Me.EditBtn.TabIndex = 61
        Me.Tipster.SetToolTip(Me.EditBtn, "Edit/cancel editing the current selection")
        Me.EditBtn.UseVisualStyleBackColor = True
        '
        'NewBtn
        '
        Me.NewBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewBtn.ImageKey = "Add.png"
        Me.NewBtn.ImageList = Me.ButtonImages
        Me.NewBtn.Location = New System.Drawing.Point(262, 0)
        Me.NewBtn.Name = "NewBtn"
        Me.NewBtn.Size = New System.Drawing.Size(21, 21)
        Me.NewBtn.TabIndex = 60
        Me.Tipster.SetToolTip(Me.NewBtn, "Add new")
        Me.NewBtn.UseVisualStyleBackColor = True
        '
        'SaveBtn
        '
        Me.SaveBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveBtn.Enabled = False
        Me.SaveBtn.ImageKey = "Save.png"
        Me.SaveBtn.ImageList = Me.ButtonImages
        Me.SaveBtn.Location = New System.Drawing.Point(310, 0)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(21, 21)
        Me.SaveBtn.TabIndex = 59
        Me.Tipster.SetToolTip(Me.SaveBtn, "Save the current selection")
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'DropDown
        '
        Me.DropDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DropDown.FormattingEnabled = True
        Me.DropDown.Location = New System.Drawing.Point(0, 0)
        Me.DropDown.Name = "DropDown"
        Me.DropDown.Size = New System.Drawing.Size(256, 21)
        Me.DropDown.TabIndex = 58
        '
        'SchemeWidget
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DeleteBtn)
        Me.Controls.Add(Me.EditBtn)
        Me.Controls.Add(Me.NewBtn)
        Me.Controls.Add(Me.SaveBtn)
        Me.Controls.Add(Me.DropDown)
        Me.Name = "SchemeWidget"
        Me.Size = New System.Drawing.Size(355, 21)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents EditBtn As System.Windows.Forms.Button
    Friend WithEvents NewBtn As System.Windows.Forms.Button
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents DropDown As System.Windows.Forms.ComboBox
    Friend WithEvents Tipster As System.Windows.Forms.ToolTip

End Class
