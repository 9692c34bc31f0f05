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
            ' "Walk09" becomes "Walk10". The raised value is stored back, so reopening without OK
            ' raises it again.
            LastUsedString = IncrementTrailingNumber(LastUsedString)
            Me.TextBox.Text = LastUsedString
        End If

        'Select the text
        Me.TextBox.Select()
    End Sub
End Class
