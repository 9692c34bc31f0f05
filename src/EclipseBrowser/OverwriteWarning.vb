''' <summary>
''' Dialog that asks whether to restore the C3D file of one version and closes with OK or Cancel as
''' its DialogResult; the caller sets MyVersionIndex before showing it, because Load reads it.
''' </summary>
Public Class OverwriteWarning

    Public MyVersionIndex As Integer = 0

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OverwriteWarning_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuestionMarkLabel.Image = System.Drawing.SystemIcons.Question.ToBitmap

        ' Symbol images for the versions start at image index 6, so version 0 shows image 6 and
        ' version 1 shows image 7.
        Symbol1Label.ImageIndex = 6 + MyVersionIndex

        VersionLabel.Text = "Restore the """ + Preferences.C3DVersionStrings(MyVersionIndex) + """ C3D file: "
        ' This runs after the text is set, so the label's width at that point places the symbol
        ' one pixel to its right.
        Symbol1Label.Location = New Point(VersionLabel.Location.X + VersionLabel.Size.Width + 1, Symbol1Label.Location.Y)

        PSymbolLabel.Location = New Point(OverwriteLabel.Location.X + OverwriteLabel.Size.Width + 1, PSymbolLabel.Location.Y)
    End Sub

End Class
