''' <summary>
''' Dialog that lists every registered Eclipse database when it loads. OK removes the database
''' selected in that list from Preferences.RegisteredEclipseDatabases and saves the global settings,
''' then closes with OK. If nothing is selected, the TryCast yields Nothing and OK closes without
''' changing anything. Cancel closes with Cancel and leaves the registered list alone.
''' </summary>
Public Class RemoveEclipseDatabase
   
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim ed As Preferences.EclipseDatabase = TryCast(DatabaseList.SelectedItem, Preferences.EclipseDatabase)
        If ed IsNot Nothing Then
            Preferences.RegisteredEclipseDatabases.Remove(ed)
            Preferences.SaveGlobalSettings()
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RemoveEclipseDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each db As Preferences.EclipseDatabase In Preferences.RegisteredEclipseDatabases
            DatabaseList.Items.Add(db)
        Next
    End Sub
End Class
