''' <summary>
''' A modal dialog that reports the user's choice through DialogResult, OK or Cancel, and then
''' closes itself. Each change of the combo box selection enables the OK button while an item is
''' selected and disables it when the selection is cleared (index -1).
''' </summary>
Public Class EquivalentNodeTypeDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub EquivalentCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EquivalentCB.SelectedIndexChanged
        Me.OK_Button.Enabled = (EquivalentCB.SelectedIndex >= 0)
    End Sub
End Class
