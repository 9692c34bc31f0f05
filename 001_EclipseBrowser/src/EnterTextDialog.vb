Public Class EnterTextDialog

    ''' <summary>
    ''' This is Shared, so text accepted with OK carries over to later instances of the dialog.
    ''' </summary>
    Private Shared LastUsedString As String = ""

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        LastUsedString = Me.TextBox.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub EnterTextDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'If available, increment text by one
        If (Not String.IsNullOrEmpty(LastUsedString)) AndAlso String.IsNullOrEmpty(Me.TextBox.Text) Then
            Dim idx As Int32 = LastUsedString.Length - 1
            Try
                ' This walks left from the end, and a non-digit makes Convert throw, which ends
                ' the walk. "Trial19" becomes "Trial20", and "123" becomes "124".
                While Convert.ToInt32(LastUsedString.Substring(idx, 1)) <> 0
                    idx -= 1
                    If idx < 0 Then Exit While
                End While
            Catch ex As Exception

            End Try
            If idx < (LastUsedString.Length - 1) Then
                Dim int As Int32 = Convert.ToInt32(LastUsedString.Substring(idx + 1))
                ' The raised value is stored back, so reopening without OK raises it again.
                LastUsedString = LastUsedString.Substring(0, idx + 1) & (int + 1).ToString
            End If
            Me.TextBox.Text = LastUsedString
        End If

        'Select the text
        Me.TextBox.Select()
    End Sub
End Class
