' A preferences dialog that reads and writes the shared Preferences settings: four version
' strings, the ordered column layout, each column's fixed value list or force plate strike
' settings, and the node type strings of the hierarchy. Load fills the controls from Preferences,
' then builds the column list view and the hierarchy text box and combo box pairs. Most handlers
' write straight into the Preferences objects as the user edits, so Cancel only closes the dialog
' and leaves those edits in place; only the version strings wait for OK. Each list view item's Tag
' is its Column object, and the editing handlers reach the column through the single selected
' item.
Imports System.Windows.Forms
Imports GlobalUtilities

Public Class PreferencesDlg
    ''' <summary>
    ''' Parallel arrays filled by InitHierarchy: position i in both belongs to
    ''' Preferences.UserConfigurableTypes(i), and the change handlers use a control's position to
    ''' find its partner and its node type.
    ''' </summary>
    Private MyTextBoxes() As TextBox
    Private MyComboBoxes() As ComboBox

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The version strings are copied back only here, so Cancel leaves them unchanged.
        Preferences.C3DVersionStrings(0) = Version1TB.Text
        Preferences.C3DVersionStrings(1) = Version2TB.Text
        Preferences.C3DVersionStrings(2) = Version3TB.Text
        Preferences.C3DVersionStrings(3) = Version4TB.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PreferencesDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo lists the enum values in order; later handlers convert
        ' FieldCombo.SelectedIndex directly to EColumnType, so a value's position in this list is
        ' taken as its enum value.
        Me.FieldCombo.DataSource = System.Enum.GetValues(GetType(Preferences.EColumnType))
        StrikeTypeCombo.DataSource = Preferences.ForceplateStrikeStrings
        ' Set the values for the version labels
        Version1TB.Text = Preferences.C3DVersionStrings(0)
        Version2TB.Text = Preferences.C3DVersionStrings(1)
        Version3TB.Text = Preferences.C3DVersionStrings(2)
        Version4TB.Text = Preferences.C3DVersionStrings(3)

        ' The column list is built before the hierarchy controls; neither depends on the other.
        InitListView()
        InitHierarchy()
    End Sub

    Private Sub PathTextBoxChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WallTextureTB.TextChanged
        ' The sender's Tag must hold an EclipseExternalFilePath; with late binding on Object, a
        ' Tag of another type fails at this cast.
        Dim externalPath As Preferences.EclipseExternalFilePath = CType(sender.Tag, Preferences.EclipseExternalFilePath)
        externalPath.FilePath = CType(sender, TextBox).Text
    End Sub

    Public Sub PathButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The clicked control's Tag must hold the TextBox that receives the chosen path.
        Dim pathtext As TextBox = CType(sender.Tag, TextBox)

        Dim dlg As New OpenFileDialog()
        ' An empty box gives no starting folder; otherwise the browser opens in the folder of the
        ' current path.
        dlg.InitialDirectory = If(String.IsNullOrEmpty(pathtext.Text), "", System.IO.Path.GetDirectoryName(pathtext.Text))
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Setting Text raises that box's TextChanged, so for WallTextureTB the path is stored
            ' through PathTextBoxChanged.
            pathtext.Text = dlg.FileName
        End If
    End Sub


    Public Sub InitHierarchy()
        MyTextBoxes = New TextBox() {TopTB, IntermediateTB, SessionTB, TrialTB, ReportTB, SubjectTB}
        MyComboBoxes = New ComboBox() {TopCB, IntermediateCB, SessionCB, TrialCB, ReportCB, SubjectCB}

        Dim i As Integer
        For i = 0 To Preferences.UserConfigurableTypes.Length - 1
            ' Text is set before the handler is attached, so the initial fill does not call
            ' SetTypeStrings.
            MyTextBoxes(i).Text = Preferences.NodeTypes(Preferences.UserConfigurableTypes(i)).GetAllTypeStrings()
            AddHandler MyTextBoxes(i).TextChanged, AddressOf TextBoxTextChanged

            MyComboBoxes(i).DataSource = Preferences.NodeTypes(Preferences.UserConfigurableTypes(i)).MyNodeTypeStrings
            AddHandler MyComboBoxes(i).SelectedIndexChanged, AddressOf ComboBoxSelectedIndexChanged
            ' This runs after the handler is attached, but ComboBoxSelectedIndexChanged ignores
            ' index 0, so the default type string is not changed during setup.
            MyComboBoxes(i).SelectedIndex = 0
        Next i
    End Sub

    Private Sub TextBoxTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        Dim index As Integer = Array.IndexOf(MyTextBoxes, tb)
        ' The edited text is parsed back into the node type's strings, then the combo is rebound
        ' so its list matches; a rebind that resets to index 0 is ignored by the combo handler.
        Preferences.NodeTypes(Preferences.UserConfigurableTypes(index)).SetTypeStrings(tb.Text)
        MyComboBoxes(index).DataSource = Preferences.NodeTypes(Preferences.UserConfigurableTypes(index)).MyNodeTypeStrings
    End Sub
    Private Sub ComboBoxSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim index As Integer = Array.IndexOf(MyComboBoxes, cb)
        ' Index 0 is skipped; picking any later entry makes it the default type string, and
        ' rewriting the text box then raises TextBoxTextChanged, which reparses the strings and
        ' rebinds this combo.
        If (cb.SelectedIndex > 0) Then
            Preferences.NodeTypes(Preferences.UserConfigurableTypes(index)).SetDefaultTypeString(CType(cb.SelectedItem, String))
            MyTextBoxes(index).Text = Preferences.NodeTypes(Preferences.UserConfigurableTypes(index)).GetAllTypeStrings()
        End If
    End Sub

    Public Sub InitListView()
        ' The list is rebuilt from scratch, which drops any selection, so the move handlers
        ' reselect afterwards.
        ColumnLayoutListView.Items.Clear()
        Dim i As Integer = 0
        For i = 0 To Preferences.ColumnLayoutArray.Count - 1
            ' The first column shows the 1-based position, so the third column in the layout shows
            ' "3".
            Dim item As ListViewItem = ColumnLayoutListView.Items.Add((i + 1).ToString)
            item.SubItems.Add(Preferences.ColumnLayoutArray(i).Type.ToString)
            item.SubItems.Add(Preferences.ColumnLayoutArray(i).MyName)
            item.SubItems.Add(Preferences.ColumnLayoutArray(i).MyWidth.ToString)
            ' Storing the Column itself means edits made through the Tag change the entry held in
            ' ColumnLayoutArray.
            item.Tag = Preferences.ColumnLayoutArray(i)
        Next i
    End Sub

    Private Sub ColumnLayoutListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnLayoutListView.SelectedIndexChanged
        ' With zero or several items selected, the editors are cleared and disabled, so the Up,
        ' Down and Remove handlers only run with exactly one selection.
        If ColumnLayoutListView.SelectedItems.Count = 1 Then
            Dim col As Preferences.Column = CType(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
            ' When this changes the combo's index it raises FieldCombo_SelectedIndexChanged, which
            ' fills the value and force plate panels for this column.
            FieldCombo.SelectedItem = col.Type
            DescTextBox.Text = col.MyName
            WidthTextBox.Text = col.MyWidth.ToString
            SetEnabledControls(True)
        Else
            FieldCombo.SelectedItem = Nothing
            DescTextBox.Text = ""
            WidthTextBox.Text = ""
            SetEnabledControls(False)
        End If
    End Sub

    Private Sub SetEnabledControls(ByVal bEnabled As Boolean)
        FieldCombo.Enabled = bEnabled
        DescTextBox.Enabled = bEnabled
        WidthTextBox.Enabled = bEnabled
        UpBtn.Enabled = bEnabled
        DownBtn.Enabled = bEnabled
        RemoveBtn.Enabled = bEnabled
    End Sub

    Private Sub AddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBtn.Click
        Dim col As New Preferences.Column
        ' Each unused type overwrites the previous one, so the last unused type in enum order
        ' wins; with six types where the first three are in use, the sixth is chosen.
        For Each itemtype As Preferences.EColumnType In System.Enum.GetValues(GetType(Preferences.EColumnType))
            If GetColumn(itemtype) Is Nothing Then
                col.Type = itemtype
            End If
        Next itemtype
        ' If every type is taken, Type keeps the value New gave it, which is then already in use
        ' and is rejected here.
        If GetColumn(col.Type) IsNot Nothing Then
            MessageBox.Show("All column types are already in use. Please re-configure an existing column.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        col.MyName = col.Type.ToString()
        ' The new column's name is the type's enum name and its width comes from the per-type
        ' default table.
        col.MyWidth = Preferences.DefaultColumnWidths(col.Type)
        Preferences.ColumnLayoutArray.Add(col)
        Me.InitListView()
    End Sub

    Private Function GetColumn(ByVal type As Preferences.EColumnType) As Preferences.Column
        ' Linear search returning the first column of that type, or Nothing when none has it.
        For Each col As Preferences.Column In Preferences.ColumnLayoutArray
            If col.Type = type Then
                Return col
            End If
        Next
        Return Nothing
    End Function

    Private Sub RemoveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveBtn.Click
        ' Remove is enabled only with a single selection, so SelectedIndices(0) is the item to
        ' delete; list view and array share positions.
        Preferences.ColumnLayoutArray.RemoveAt(ColumnLayoutListView.SelectedIndices(0))
        InitListView()
    End Sub

    Private Sub UpBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpBtn.Click
        Dim index As Integer = ColumnLayoutListView.SelectedIndices(0)
        ' The top item cannot move up; moving is a remove followed by an insert one place earlier.
        If (index > 0) Then
            Dim col As Preferences.Column = Preferences.ColumnLayoutArray(index)
            Preferences.ColumnLayoutArray.RemoveAt(index)
            Preferences.ColumnLayoutArray.Insert(index - 1, col)
            InitListView()
            ' Reselecting after the rebuild raises the selection handler, which fills and
            ' re-enables the editors for the moved column.
            ColumnLayoutListView.Items(index - 1).Selected = True
        End If
    End Sub

    Private Sub DownBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownBtn.Click
        Dim index As Integer = ColumnLayoutListView.SelectedIndices(0)
        ' The last item cannot move down.
        If (index < Preferences.ColumnLayoutArray.Count - 1) Then
            Dim col As Preferences.Column
            col = Preferences.ColumnLayoutArray(index)
            Preferences.ColumnLayoutArray.RemoveAt(index)
            Preferences.ColumnLayoutArray.Insert(index + 1, col)
            InitListView()
            ColumnLayoutListView.Items(index + 1).Selected = True
        End If
    End Sub

    Private Sub FieldCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldCombo.SelectedIndexChanged
        If ColumnLayoutListView.SelectedItems.Count = 1 Then
            ' The Type cell is updated before the uniqueness check; a rejected choice is corrected
            ' by the re-entry below.
            ColumnLayoutListView.SelectedItems(0).SubItems(1).Text = FieldCombo.SelectedItem.ToString()
            Dim col As Preferences.Column = CType(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)

            ' ForcePlate is exempt from the uniqueness check, so several ForcePlate columns may
            ' exist.
            If FieldCombo.SelectedIndex <> Preferences.EColumnType.ForcePlate Then
                ' If(GetColumn(...), col) yields col when no column has that type, so the test
                ' fails only when another column already owns it; choosing this column's own type
                ' or an unused one passes.
                If col IsNot If(GetColumn(CType(FieldCombo.SelectedIndex, Preferences.EColumnType)), col) Then   ' Can only have one column type instance in a column
                    MessageBox.Show("Column type already in use. Please select another", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Resetting SelectedIndex re-enters this handler with the column's own type,
                    ' which passes the check and restores the Type cell text.
                    FieldCombo.SelectedIndex = CType(col.Type, Integer)
                    Return
                End If
            End If
            col.Type = CType(FieldCombo.SelectedIndex, Preferences.EColumnType)
            ChooseFromLB.Items.Clear()
            ' Text-like types can use a fixed value list or free typing, ForcePlate uses the
            ' strike settings panel, and every other type gets neither.
            Select Case CType(FieldCombo.SelectedIndex, Preferences.EColumnType)
                Case Preferences.EColumnType.Description, Preferences.EColumnType.Notes, Preferences.EColumnType.Type, Preferences.EColumnType.Classification, Preferences.EColumnType.Gender, Preferences.EColumnType.Side, Preferences.EColumnType.Diagnosis, Preferences.EColumnType.Injury, Preferences.EColumnType.Pathology, Preferences.EColumnType.Activity
                    ChooseFromRB.Enabled = True
                    TypeFreelyRB.Enabled = True
                    For Each val As Preferences.ColumnValue In col.MyValues
                        ChooseFromLB.Items.Add(val.MyValue)
                    Next val
                    ' A column with stored values opens in choose-from mode; checking ChooseFromRB
                    ' raises its handler, which fills the list box again from MyValues.
                    If col.MyValues.Count > 0 Then
                        ChooseFromRB.Checked = True
                        MutuallyExclusive.Checked = col.MyValuesAreMutuallyExclusiveInSession
                        FixedFieldGroupBox.Enabled = True
                    Else
                        TypeFreelyRB.Checked = True
                    End If
                    ForcePlateGroupBox.Enabled = False
                Case Preferences.EColumnType.ForcePlate
                    FixedFieldGroupBox.Enabled = False
                    ForcePlateGroupBox.Enabled = True
                    ' The force plate panel reads MyValues by strike type index, so this column
                    ' needs an entry for each strike type shown.
                    UpdateForceplateSettings()
                Case Else
                    ChooseFromRB.Enabled = False
                    TypeFreelyRB.Enabled = False
                    FixedFieldGroupBox.Enabled = False
                    ForcePlateGroupBox.Enabled = False
            End Select
        End If
    End Sub

    Private Sub DescTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescTextBox.TextChanged
        If ColumnLayoutListView.SelectedItems.Count = 1 Then
            Dim col As Preferences.Column = CType(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
            ' The name and its list view cell follow each keystroke.
            col.MyName = DescTextBox.Text
            ColumnLayoutListView.SelectedItems(0).SubItems(2).Text = DescTextBox.Text
        End If
    End Sub

    Private Sub WidthTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthTextBox.TextChanged
        If ColumnLayoutListView.SelectedItems.Count = 1 Then
            Try
                Dim width As Integer
                ' Text that does not parse, such as "12a" or an empty box, is ignored and the last
                ' valid width stays.
                If Integer.TryParse(WidthTextBox.Text, width) Then
                    Dim col As Preferences.Column = CType(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
                    col.MyWidth = width
                    ColumnLayoutListView.SelectedItems(0).SubItems(3).Text = width.ToString()
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub StrikeTypeCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StrikeTypeCombo.SelectedIndexChanged
        UpdateForceplateSettings()
    End Sub

    Private Sub UpdateForceplateSettings()
        If ColumnLayoutListView.SelectedItems.Count <> 1 Then Return

        Dim col As Preferences.Column = DirectCast(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
        ' MyValues positions line up with StrikeTypeCombo positions: strike type index 2 shows the
        ' text and colour of MyValues(2).
        FPDescTextBox.Text = col.MyValues(StrikeTypeCombo.SelectedIndex).MyValue
        FPColourBtn.BackColor = col.MyValues(StrikeTypeCombo.SelectedIndex).MyColour
    End Sub


    Private Sub FPDescTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FPDescTextBox.TextChanged
        If ColumnLayoutListView.SelectedItems.Count <> 1 Then Return

        Dim col As Preferences.Column = DirectCast(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
        ' Each keystroke writes the description into the value for the current strike type.
        col.MyValues(StrikeTypeCombo.SelectedIndex).MyValue = FPDescTextBox.Text

    End Sub

    Private Sub FPColourBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FPColourBtn.Click
        If ColumnLayoutListView.SelectedItems.Count <> 1 Then Return
        Dim dlg As New ColorDialog()
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FPColourBtn.BackColor = dlg.Color
            Dim col As Preferences.Column = CType(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
            ' The button colour and the stored colour are set together so the button always shows
            ' the saved value.
            col.MyValues(StrikeTypeCombo.SelectedIndex).MyColour = dlg.Color
        End If
    End Sub

    Private Sub AddFieldBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFieldBtn.Click
        ' Add returns the new item's index; selecting it raises ChooseFromLB_SelectedIndexChanged,
        ' which appends a matching ColumnValue so MyValues stays aligned with the list box.
        ChooseFromLB.SelectedIndex = ChooseFromLB.Items.Add("<EDIT THIS>")
    End Sub

    Private Sub RemoveFieldBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFieldBtn.Click
        If ChooseFromLB.SelectedIndex >= 0 Then
            ' The value is removed from the column first, while SelectedIndex still points at it,
            ' then from the list box at the same position, keeping both lists aligned.
            CType(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column).MyValues.RemoveAt(ChooseFromLB.SelectedIndex)
            ChooseFromLB.Items.RemoveAt(ChooseFromLB.SelectedIndex)
        End If
    End Sub

    Private Sub ChooseFromLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChooseFromLB.SelectedIndexChanged
        If ChooseFromLB.SelectedIndex < 0 Then Return
        If EditValueTB.Text <> ChooseFromLB.SelectedItem Then
            Dim col As Preferences.Column = CType(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
            ' MyValues is padded with black entries until the selected position exists; with three
            ' values and index 3 selected, one entry is added.
            While col.MyValues.Count <= ChooseFromLB.SelectedIndex
                col.MyValues.Add(New Preferences.ColumnValue(CType(ChooseFromLB.SelectedItem, String), Drawing.Color.Black))
            End While
            ' Setting this text raises EditValueTB_TextChanged, which writes the text back into
            ' the list box item and the column value.
            EditValueTB.Text = CType(ChooseFromLB.SelectedItem, String)
        End If
    End Sub

    Private Sub EditValueTB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditValueTB.TextChanged
        If ChooseFromLB.SelectedIndex >= 0 Then
            ' The edit replaces the selected list box item and the value at the same index, so
            ' both keep the same text.
            ChooseFromLB.Items(ChooseFromLB.SelectedIndex) = EditValueTB.Text
            Dim col As Preferences.Column = CType(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
            col.MyValues(ChooseFromLB.SelectedIndex).MyValue = EditValueTB.Text
        End If
    End Sub

    Private Sub ChooseFromRB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChooseFromRB.CheckedChanged
        If ColumnLayoutListView.SelectedItems.Count <> 1 Then Return

        Dim col As Preferences.Column = DirectCast(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
        ' Choose-from mode rebuilds the list box from the column's values; switching to free
        ' typing deletes all stored values, so switching back starts with an empty list.
        If ChooseFromRB.Checked Then
            FixedFieldGroupBox.Enabled = True
            ChooseFromLB.Items.Clear()
            For Each val As Preferences.ColumnValue In col.MyValues
                ChooseFromLB.Items.Add(val.MyValue)
            Next
        Else
            FixedFieldGroupBox.Enabled = False
            ChooseFromLB.Items.Clear()
            col.MyValues.Clear()
        End If
    End Sub

    Private Sub MutuallyExclusive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MutuallyExclusive.CheckedChanged
        If ColumnLayoutListView.SelectedItems.Count <> 1 Then Return

        Dim col As Preferences.Column = DirectCast(ColumnLayoutListView.SelectedItems(0).Tag, Preferences.Column)
        ' The flag is stored on the column as soon as the box is toggled.
        col.MyValuesAreMutuallyExclusiveInSession = MutuallyExclusive.Checked
    End Sub

End Class
