''' <summary>
''' Dialog that collects a database name. Each edit to the name re-runs the validity check, enabling
''' OK and hiding the error label only for an acceptable name. OK and Cancel close it with the
''' matching DialogResult.
''' </summary>
Public Class NewDatabaseDlg
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DatabaseNameTextBox_TextChanged(sender As Object, e As EventArgs) Handles DatabaseNameTextBox.TextChanged
        ' The check runs on every keystroke, so OK tracks the current text.
        OK_Button.Enabled = IsValidName()
        ErrLabel.Visible = Not OK_Button.Enabled
    End Sub

    Private Function IsValidName() As Boolean
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            If DatabaseNameTextBox.Text.Contains(CStr(c)) Then
                Return False
            End If
        Next
        For Each c As Char In System.IO.Path.GetInvalidPathChars()
            If DatabaseNameTextBox.Text.Contains(CStr(c)) Then
                Return False
            End If
        Next
        ' A name such as "data.db" passes both character checks above but is still rejected here,
        ' because any period fails.
        If DatabaseNameTextBox.Text.Contains(".") Then
            Return False
        End If
        Return True
    End Function
End Class
