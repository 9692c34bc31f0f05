Partial Friend Class PathButton

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PathButton))
        Me.ArrowList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ArrowList
        '
        Me.ArrowList.ImageStream = CType(resources.GetObject("ArrowList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ArrowList.TransparentColor = System.Drawing.Color.White
        Me.ArrowList.Images.SetKeyName(0, "ArrowLeft.png")
        Me.ArrowList.Images.SetKeyName(1, "ArrowLeftGlow.png")
        Me.ArrowList.Images.SetKeyName(2, "ArrowDown.png")
        Me.ResumeLayout(False)

    End Sub

    'Controls
    Friend WithEvents ArrowList As System.Windows.Forms.ImageList

End Class
