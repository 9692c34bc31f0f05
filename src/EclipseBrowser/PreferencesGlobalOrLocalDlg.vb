' Manages the shared Preferences state: the registered Eclipse databases, which database opens at
' startup, the Fusion XML folder, and the preference scheme files kept in the public documents
' folder. Initialize rebuilds every control from that state. Each action that changes it (create,
' register, unregister, apply scheme) calls SaveGlobalSettings and then Initialize again so the
' lists match. The startup radio buttons and the database combo write Preferences.StartupDatabase
' as they change, and that choice is saved when Cancel_Button closes the dialog. Scheme names are
' the scheme file names without the ".EclipsePreferences" extension.
Imports System.Windows.Forms
Imports System.IO
Imports GlobalUtilities

Public Class PreferencesGlobalOrLocalDlg

    Dim MyBrowser As Browser

    Public Sub New(ByRef b As Browser)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyBrowser = b
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The radio buttons and the database combo write Preferences.StartupDatabase directly, so
        ' Close is where those choices are saved, with the Fusion folder as the box shows it.
        Preferences.FusionXMLFileFolder = FusionXMLTB.Text
        Preferences.SaveGlobalSettings()
        ' The dialog reports Cancel whatever was chosen, because saving has already happened
        ' above.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PreferencesGlobalOrLocalDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Initialize()

    End Sub

    ''' <summary>
    ''' Runs on Load and again after every change, so it must be safe to repeat: it clears the list
    ''' view and rebinds both combos instead of appending to them.
    ''' </summary>
    Private Sub Initialize()
        DatabaseCB.DataSource = Preferences.RegisteredEclipseDatabases

        If Preferences.StartupDatabase Is Nothing Then
            ' A Nothing StartupDatabase means start with the last used database. Checking this
            ' button fires its handler, which disables the combo.
            LastUsedRB.Checked = True
        Else
            ' The selection is set before StartWithRB is checked, so the combo handler leaves the
            ' preference alone here. Checking StartWithRB then stores the combo's SelectedItem. If
            ' the saved database is not found, the item chosen by data binding is stored instead.
            If DatabaseCB.Items.IndexOf(Preferences.StartupDatabase) >= 0 Then DatabaseCB.SelectedIndex = DatabaseCB.Items.IndexOf(Preferences.StartupDatabase)
            StartWithRB.Checked = True
        End If

        FusionXMLTB.Text = Preferences.FusionXMLFileFolder


        ' Each row keeps its EclipseDatabase object in Tag. The selection, unregister and apply
        ' handlers read it back from there, and the subitems follow the name in Folder then Scheme
        ' order.
        EclipseDBListView.Items.Clear()

        For Each d As Preferences.EclipseDatabase In Preferences.RegisteredEclipseDatabases
            Dim item As ListViewItem = EclipseDBListView.Items.Add(d.Name)
            item.Tag = d
            item.SubItems.Add(d.Folder)
            item.SubItems.Add(d.Scheme)
        Next


        ' The DataSource is cleared first because a data-bound ComboBox does not allow its Items
        ' to be changed directly.
        CurrentPreferenceCB.DataSource = Nothing
        CurrentPreferenceCB.Items.Clear()
        Dim list As New List(Of String)
        ' Each scheme file gives one entry. For example, "Office.EclipsePreferences" is listed as
        ' "Office".
        For Each f As String In IO.Directory.GetFiles(Utils.GetPublicDocumentsFolder(True), "*.EclipsePreferences")
            list.Add(IO.Path.GetFileNameWithoutExtension(f))
        Next
        ' With no scheme files, "Default" is offered so that SelectedItem is never Nothing in the
        ' handlers that call ToString on it. No file is created for it here.
        If list.Count = 0 Then list.Add("Default")

        CurrentPreferenceCB.DataSource = list

    End Sub

    ''' <summary>
    ''' Only letters and digits are accepted because the name becomes a file name. For example,
    ''' "Team2" enables the button, while "Team 2" shows the error label.
    ''' </summary>
    Private Sub NewMasterNameTB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewMasterNameTB.TextChanged
        ErrLabel.Visible = False
        For i As Integer = 0 To NewMasterNameTB.Text.Length - 1
            If Not Char.IsLetterOrDigit(NewMasterNameTB.Text(i)) Then
                ErrLabel.Visible = True
            End If
        Next
        ' Comparisons bind tighter than And, so this reads (no error) And (length > 0). Empty text
        ' skips the loop and leaves the button disabled.
        CreateNewSchemeBtn.Enabled = ErrLabel.Visible = False And NewMasterNameTB.Text.Length > 0
    End Sub

    Private Sub CreateNewDBBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewDBBtn.Click
        Try
            Dim fb As New FolderBrowserDialog
            fb.Description = "Please select a root folder for the new Database."
            fb.ShowNewFolderButton = True
            Dim res As DialogResult = fb.ShowDialog()
            If res = Windows.Forms.DialogResult.OK Then
                Dim d As New NewDatabaseDlg
                If d.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Name takes the full path of the new folder. For example, root C:\Data and
                    ' name Wells give C:\Data\Wells, and the marker file below becomes
                    ' C:\Data\Wells\Wells plus the ENF extension.
                    Name = IO.Path.Combine(fb.SelectedPath, d.DatabaseNameTextBox.Text)
                    ' An existing folder is rejected by throwing, and the Catch below shows the
                    ' message.
                    If Directory.Exists(Name) Then Throw New Exception("Name already in use!")
                    Directory.CreateDirectory(Name)
                    Dim f As String = Path.Combine(Name, Path.GetFileName(Name) & ExtensionsList(EFileExtensions.ENF))
                    Dim s As StreamWriter = File.CreateText(f)
                    s.Close()
                    Dim db As New Preferences.EclipseDatabase(f)
                    ' A new database takes whichever scheme is currently selected in
                    ' CurrentPreferenceCB.
                    db.Scheme = CurrentPreferenceCB.SelectedItem.ToString
                    Preferences.RegisteredEclipseDatabases.Add(db)
                    Preferences.SaveGlobalSettings()
                    Initialize()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Failed to create new Database. Error: " & ex.Message)
        End Try
    End Sub

    Private Sub RegisterBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterBtn.Click
        Try
            Dim fb As New FolderBrowserDialog
            Dim res As DialogResult = fb.ShowDialog()
            If res = Windows.Forms.DialogResult.OK Then
                ' A folder counts as a database when it holds an ENF file named after the folder
                ' itself.
                Dim f As String = IO.Path.Combine(fb.SelectedPath, Path.GetFileName(fb.SelectedPath) & ExtensionsList(EFileExtensions.ENF))
                If Not File.Exists(f) Then
                    If MessageBox.Show("The folder """ & Path.GetFileName(fb.SelectedPath) & """ is not an Eclipse Database." & vbCrLf & _
                                       "Would you like to register it anyway?", "Register?", _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    Else
                        ' Registering anyway creates that marker file empty, so the folder then
                        ' passes the same test.
                        Dim s As StreamWriter = File.CreateText(f)
                        s.Close()
                    End If
                End If

                Dim db As New Preferences.EclipseDatabase(f)
                db.Scheme = CurrentPreferenceCB.SelectedItem.ToString

                ' Duplicates are detected by ENF path, so the same folder cannot be registered
                ' twice.
                For Each registered As Preferences.EclipseDatabase In Preferences.RegisteredEclipseDatabases
                    If registered.ENFPath = db.ENFPath Then
                        MessageBox.Show("Already registered!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Next

                Preferences.RegisteredEclipseDatabases.Add(db)
                Preferences.SaveGlobalSettings()
                Initialize()

            End If
        Catch ex As Exception
            MessageBox.Show("Failed to browse for Database. Error: " & ex.Message)
        End Try
    End Sub

    Private Sub UnregisterBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnregisterBtn.Click
        Try
            ' With no row selected, SelectedItems.Item(0) throws. The empty Catch then makes the
            ' click do nothing, and the selection handler keeps the button disabled in that case.
            If MessageBox.Show("The Database named """ & EclipseDBListView.SelectedItems.Item(0).Text & """" & vbCrLf & _
             "will be unregistered and removed from the list." & vbCrLf & _
             "Please note that the Database will NOT be deleted!" & vbCrLf & vbCrLf & _
             "Proceed?", "Remove Database", MessageBoxButtons.YesNo, _
             MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Sub
            Else
                ' This removes only the registration. The folder and its files stay on disk.
                Preferences.RegisteredEclipseDatabases.Remove(CType(EclipseDBListView.SelectedItems.Item(0).Tag, Preferences.EclipseDatabase))
                Preferences.SaveGlobalSettings()
                Initialize()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ApplySchemeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplySchemeBtn.Click
        Try
            If MessageBox.Show("The Preference Scheme named """ & CurrentPreferenceCB.SelectedItem.ToString & """" & vbCrLf & _
           "will be applied to the database """ & EclipseDBListView.SelectedItems.Item(0).Text & """" & vbCrLf & _
           "Proceed?", "Apply Scheme", MessageBoxButtons.YesNo, _
           MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Sub
            Else
                ' The Tag holds the object stored in RegisteredEclipseDatabases, so setting Scheme
                ' here changes the registered entry before it is saved.
                CType(EclipseDBListView.SelectedItems.Item(0).Tag, Preferences.EclipseDatabase).Scheme = CurrentPreferenceCB.SelectedItem.ToString
                Preferences.SaveGlobalSettings()
                Initialize()
            End If
        Catch ex As Exception
            MessageBox.Show("Could not create apply scheme. Error: " + ex.Message)
        End Try
    End Sub

    Private Sub CreateNewSchemeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewSchemeBtn.Click
        Try
            If MessageBox.Show("A new Preference Scheme named """ & NewMasterNameTB.Text & """" & vbCrLf & _
             "based on the current scheme """ & CurrentPreferenceCB.SelectedItem.ToString & """" & vbCrLf & _
             "will be created. Proceed?", "New Scheme", MessageBoxButtons.YesNo, _
             MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Sub
            Else
                Dim folder As String = Utils.GetPublicDocumentsFolder(True)
                ' The new scheme starts as a copy of the selected scheme's file. If the target
                ' already exists, or the source is the "Default" placeholder with no file, the
                ' copy throws and the error is shown.
                My.Computer.FileSystem.CopyFile(IO.Path.Combine(folder, CurrentPreferenceCB.SelectedItem.ToString & ".EclipsePreferences"), _
                                IO.Path.Combine(folder, NewMasterNameTB.Text & ".EclipsePreferences"))
                Initialize()
            End If
        Catch ex As Exception
            MessageBox.Show("Could not create new scheme. Error: " + ex.Message)
        End Try
    End Sub

    Private Sub EditBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBtn.Click

        Try
            ' Loads the scheme's column layout into shared state for PreferencesDlg to edit. The
            ' layout is written back only when that dialog returns OK, and any failure is ignored.
            Preferences.EclipseDatabase.InitializeColumnLayout(CurrentPreferenceCB.SelectedItem.ToString)
            Dim d As New PreferencesDlg
            d.Text = "Edit Preference Scheme: " & CurrentPreferenceCB.SelectedItem.ToString
            If d.ShowDialog = Windows.Forms.DialogResult.OK Then
                Preferences.EclipseDatabase.SaveColumnLayout(CurrentPreferenceCB.SelectedItem.ToString)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub LastUsedRB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastUsedRB.CheckedChanged
        If LastUsedRB.Checked Then
            DatabaseCB.Enabled = False
            ' StartupDatabase is cleared each time this button becomes checked, which also
            ' discards the database chosen in the combo.
            Preferences.StartupDatabase = Nothing
        End If
    End Sub

    Private Sub StartWithRB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartWithRB.CheckedChanged
        If StartWithRB.Checked Then
            DatabaseCB.Enabled = True
            ' The current combo item becomes the startup database. This is Nothing if no databases
            ' are registered.
            Preferences.StartupDatabase = CType(DatabaseCB.SelectedItem, Preferences.EclipseDatabase)
        End If
    End Sub

    Private Sub DatabaseCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseCB.SelectedIndexChanged
        ' The index check skips the -1 state seen while the combo rebinds. Picking a database only
        ' counts while StartWithRB is checked.
        If DatabaseCB.SelectedIndex >= 0 AndAlso StartWithRB.Checked Then Preferences.StartupDatabase = CType(DatabaseCB.SelectedItem, Preferences.EclipseDatabase)
    End Sub

    Private Sub BrowseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseBtn.Click
        Try
            Dim fb As New FolderBrowserDialog
            ' The picker opens at the folder shown in the box. Unlike the startup choice, a new
            ' folder is saved at once.
            fb.SelectedPath = FusionXMLTB.Text
            fb.ShowNewFolderButton = True
            fb.Description = "Please select the folder where Fusion will write the XML file."
            Dim res As DialogResult = fb.ShowDialog()
            If res = Windows.Forms.DialogResult.OK Then
                FusionXMLTB.Text = fb.SelectedPath
                Preferences.FusionXMLFileFolder = fb.SelectedPath
                Preferences.SaveGlobalSettings()
            End If
        Catch ex As Exception
            MessageBox.Show("Browse for database failed. Error: " + ex.Message)
        End Try

    End Sub

    Private Sub EclipseDBListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EclipseDBListView.SelectedIndexChanged
        ' Apply and Unregister act on SelectedItems.Item(0), so they are enabled only when exactly
        ' one row is selected.
        If EclipseDBListView.SelectedItems.Count = 1 Then
            ApplySchemeBtn.Enabled = True
            UnregisterBtn.Enabled = True
            Dim db As Preferences.EclipseDatabase = CType(EclipseDBListView.SelectedItems.Item(0).Tag, Preferences.EclipseDatabase)
            ' The scheme combo follows the selected database, so Apply and Edit start from that
            ' database's current scheme.
            CurrentPreferenceCB.SelectedItem = db.Scheme
        Else
            UnregisterBtn.Enabled = False
            ApplySchemeBtn.Enabled = False
        End If
    End Sub


End Class
