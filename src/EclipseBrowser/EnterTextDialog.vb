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
            ' This walks left from the end over all trailing digits, and the raised number keeps
            ' their count. "Walk09" becomes "Walk10", "Trial10" becomes "Trial11", and "123" becomes "124".
            While idx >= 0 AndAlso Char.IsDigit(LastUsedString(idx))
                idx -= 1
            End While
            If idx < (LastUsedString.Length - 1) Then
                Dim number As Decimal = Convert.ToDecimal(LastUsedString.Substring(idx + 1))
                ' The raised value is stored back, so reopening without OK raises it again.
                LastUsedString = LastUsedString.Substring(0, idx + 1) & (number + 1).ToString(New String("0"c, LastUsedString.Length - idx - 1))
            End If
            Me.TextBox.Text = LastUsedString
        End If

        'Select the text
        Me.TextBox.Select()
    End Sub
End Class
