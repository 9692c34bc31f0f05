Imports GlobalUtilities.Schemes

Public Class SchemeWidget

#Region "Declarations"
	Public Event UpdateGUI(ByVal sender As Object, ByVal e As System.EventArgs)
	Public Event NewScheme(ByVal sender As Object, ByVal e As NewSchemeEventArgs)
	Public Event SaveScheme(ByVal sender As Object, ByVal e As System.EventArgs)
	Private MySchemeList As SchemeList
	Private DefaultItem, LastChosenItem As EditableItemBaseClass
#End Region
#Region "Constructors/Destructors"
	Public Sub New()
		InitializeComponent()
	End Sub
#End Region
#Region "Properties"
	''' <summary>
	''' Shadows, so a caller holding this as a Control sets the base Enabled instead. Edit and Save
	''' are left alone, keeping any edit in progress.
	''' </summary>
	Public Shadows Property Enabled() As Boolean
		Get
			Return DropDown.Enabled
		End Get
		Set(ByVal value As Boolean)
			DropDown.Enabled = value
			NewBtn.Enabled = value
			DeleteBtn.Enabled = value
		End Set
	End Property
	''' <summary>
	''' Edit mode has no separate flag; Save being enabled is the flag, so anything that disables
	''' SaveBtn also ends editing.
	''' </summary>
	Public ReadOnly Property IsEditing() As Boolean
		Get
			Return SaveBtn.Enabled
		End Get
	End Property
	Public Property SelectedItem() As String
		Get
			If DropDown.SelectedIndex >= 0 Then
				Return CStr(DropDown.SelectedItem)
			Else
				' An empty string stands for no selection.
				Return ""
			End If
		End Get
		Set(ByVal value As String)
			If DropDown.Items.IndexOf(value) >= 0 Then
				DropDown.SelectedItem = value
			Else
				DropDown.SelectedIndex = -1
			End If
		End Set
	End Property
	Public Property SelectedIndex() As Integer
		Get
			Return DropDown.SelectedIndex
		End Get
		Set(ByVal value As Integer)
			If value < 0 OrElse value >= DropDown.Items.Count Then
				DropDown.SelectedIndex = -1
			Else
				DropDown.SelectedIndex = value
			End If
		End Set
	End Property
#End Region
#Region "Methods"
	Public Sub Initialize(ByRef list As SchemeList, ByRef defItem As EditableItemBaseClass, ByVal InitialSelection As String)
		' A name not in the list gives -1, which leaves nothing selected.
		Initialize(list, defItem, Array.IndexOf(Of String)(list.GetNames, InitialSelection))
	End Sub
	Public Sub Initialize(ByRef list As SchemeList, ByRef defItem As EditableItemBaseClass, ByVal InitialSelectionIndex As Integer)
		MySchemeList = list
		DefaultItem = defItem
		UpdateDropDown()
		If DropDown.Items.Count > InitialSelectionIndex Then
			DropDown.SelectedIndex = InitialSelectionIndex
		End If
	End Sub
	''' <summary>
	''' Needs a current selection, because LastChosenItem is read without a check.
	''' </summary>
	Public Function GetNonselectedSchemes() As List(Of String)
		Dim s As String
		Dim list As List(Of String) = New List(Of String)
		For Each s In MySchemeList.GetNames
			If s <> LastChosenItem.GetName() Then
				list.Add(s)
			End If
		Next
		Return list
	End Function
#End Region
#Region "Methods for New, Edit, Save, Delete"
	Private Sub NewBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBtn.Click
		StartNewScheme()
	End Sub
	Private Sub StartNewScheme()
		' Offers to save or reload a scheme being edited, before edit mode is switched off below.
		CheckIfSchemeShouldBeSaved()
		' The editable style marks that a new name is being entered; Enter, Escape and leaving the
		' box only act on a name while it is set.
		DropDown.DropDownStyle = ComboBoxStyle.DropDown
		DropDown.Text = My.Resources.TypeNameAndEnter
		DropDown.Focus()
		' Save stays disabled, so IsEditing is false and the Edit button acts as cancel.
		NewBtn.Enabled = False 'no reason to add new unless until the current changes are saved
		EditBtn.ImageKey = "Cancel.png" 'switch to cancel button
		SaveBtn.Enabled = False
		RaiseEvent UpdateGUI(Me, Nothing)
	End Sub
	Private Sub EditBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBtn.Click
		' A Cancel image with Save disabled means a new name is being typed, so cancelling only
		' rebuilds the list.
		If IsEditing Then
			CheckIfSchemeShouldBeSaved()
			RaiseEvent UpdateGUI(Me, Nothing)
			'switch to edit button
		ElseIf EditBtn.ImageKey = "Cancel.png" Then
			'cancel the edit
			UpdateDropDown()
		Else
			Edit()
		End If
	End Sub
	Public Sub EnterEditMode()
		If Not IsEditing Then Edit()
	End Sub
	Private Sub Edit()
		'enter edit mode
		EditBtn.ImageKey = "Cancel.png"
		SaveBtn.Enabled = True
		RaiseEvent UpdateGUI(Me, Nothing)
	End Sub
	Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
		Save()
	End Sub
	Private Sub Save()
		'save the changes to the scheme list
		MySchemeList.GetScheme(CStr(DropDown.SelectedItem)).Save()
		EditBtn.ImageKey = "Modify.png"
		SaveBtn.Enabled = False
		RaiseEvent SaveScheme(Me, Nothing)
		RaiseEvent UpdateGUI(Me, Nothing)
	End Sub
	Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
		DeleteScheme()
	End Sub
	Public Sub CheckIfSchemeShouldBeSaved()
		If IsEditing AndAlso LastChosenItem IsNot Nothing AndAlso LastChosenItem.HasChanged() Then
			If MsgBox(My.Resources.SaveChangesScheme, MsgBoxStyle.YesNo, "Save?") = MsgBoxResult.Yes Then
				'save
				LastChosenItem.Save()
			Else
				'reload
				LastChosenItem.Load()
			End If
		End If
		'make sure there's no leftover garbage
		EditBtn.ImageKey = "Modify.png"
		SaveBtn.Enabled = False
	End Sub
	Private Sub DropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDown.SelectedIndexChanged
		' Must run before LastChosenItem is replaced, because it offers to save or reload the
		' previously chosen scheme.
		CheckIfSchemeShouldBeSaved()
		If DropDown.SelectedIndex >= 0 Then
			LastChosenItem = MySchemeList.GetScheme(CStr(DropDown.SelectedItem))
			RaiseEvent NewScheme(Me, New NewSchemeEventArgs(LastChosenItem))
		Else
			LastChosenItem = Nothing
		End If
		DropDown.DropDownStyle = ComboBoxStyle.DropDownList
		NewBtn.Enabled = True 'okay to do a new one now
		EditBtn.ImageKey = "Modify.png" 'switch to modify button
		SaveBtn.Enabled = False
		RaiseEvent UpdateGUI(Me, Nothing)
	End Sub
	Private Sub CreateNewScheme()
		Dim newName As String
		Dim item As Object
		Dim c As Char
		' Until a name is typed over the prompt, the entry stays open, so Cancel can still end it.
		If DropDown.Text = "" OrElse DropDown.Text = My.Resources.TypeNameAndEnter Then Exit Sub
		' The typed name must not match an existing entry.
		For Each item In DropDown.Items
			If DropDown.Text = item Then
				MsgBox(My.Resources.NameAlreadyInUse, MsgBoxStyle.Exclamation, "Error")
				'call up a new entry again
				NewBtn_Click(Nothing, Nothing)
				Exit Sub
			End If
		Next
		newName = DropDown.Text
		' Names containing characters that are invalid in file names are rejected, and entry
		' restarts with the prompt text.
		For Each c In IO.Path.GetInvalidFileNameChars
			If newName.Contains(c) Then
				MsgBox(My.Resources.ContainsIllegalChars, MsgBoxStyle.Exclamation, "Error")
				'call up a new entry again
				NewBtn_Click(Nothing, Nothing)
				Exit Sub
			End If
		Next
		DropDown.DropDownStyle = ComboBoxStyle.DropDownList
		MySchemeList.AddScheme(DefaultItem.Clone(newName))
		UpdateDropDown(newName)
		' Must follow UpdateDropDown, whose selection change switches edit mode off again.
		Edit() 'switch to edit mode immediately
	End Sub
	Public Sub HandleKeyDownPress(ByVal e As KeyEventArgs)
		If DropDown.DropDownStyle = ComboBoxStyle.DropDown And e.KeyValue = Keys.Enter Then
			'create the name that is typed in
			CreateNewScheme()
			e.Handled = True
		ElseIf DropDown.DropDownStyle = ComboBoxStyle.DropDown And e.KeyValue = Keys.Escape Then
			'cancel adding a new one and set to the first one; with none, reset as a selection change does
			DropDown.DropDownStyle = ComboBoxStyle.DropDownList
			If DropDown.Items.Count > 0 Then DropDown.SelectedIndex = 0 Else DropDown_SelectedIndexChanged(Nothing, Nothing)
			e.Handled = True
		ElseIf DropDown.DropDownStyle = ComboBoxStyle.DropDownList And e.KeyValue = Keys.Delete Then
			'delete
			DeleteScheme()
			e.Handled = True
		End If
	End Sub
	Public Sub DeleteScheme()
		Dim item As EditableItemBaseClass
		If DropDown.SelectedIndex < 0 Then Exit Sub
		' OkOnly is 0, so the sum is just OkCancel.
		If MsgBox(My.Resources.ConfirmDeleteScheme & " " & DropDown.SelectedItem, MsgBoxStyle.OkOnly + MsgBoxStyle.OkCancel, "Confirm delete") = MsgBoxResult.Ok Then
			item = MySchemeList.GetScheme(CStr(DropDown.SelectedItem))
			item.Delete()
			MySchemeList.RemoveScheme(item)
			' Ends editing of the deleted scheme, so the selection change below cannot save it again.
			EditBtn.ImageKey = "Modify.png"
			SaveBtn.Enabled = False
			' Falls back to the default scheme's name; if that name is not listed, nothing is
			' selected.
			UpdateDropDown(DefaultItem.GetName())
			RaiseEvent UpdateGUI(Me, Nothing)
		End If
	End Sub
#End Region
	''' <summary>
	''' Clears and refills the dropdown from the scheme list
	''' </summary>
	Public Sub UpdateDropDown(Optional ByVal SelectThis As String = "")
		' Read before Clear, which resets the selection to -1. Restoring by index means a changed
		' list can land on a different name, and an index past the end leaves nothing selected.
		Dim oldIndex As Integer = DropDown.SelectedIndex

		DropDown.Items.Clear()
		Dim s As String
		For Each s In MySchemeList.GetNames
			DropDown.Items.Add(s)
		Next
		If Not String.IsNullOrEmpty(SelectThis) Then
			SelectedItem = SelectThis
		Else
			SelectedIndex = oldIndex
		End If
	End Sub
	Private Sub DropDown_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDown.Leave
		If DropDown.DropDownStyle = ComboBoxStyle.DropDown Then
			'create the name that is typed in
			CreateNewScheme()
		End If
	End Sub
	Private Sub DropDown_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DropDown.KeyDown
		HandleKeyDownPress(e)
	End Sub
End Class

Public Class NewSchemeEventArgs
	Inherits EventArgs
	Public SelectedScheme As EditableItemBaseClass
	Public Sub New(ByRef scheme As EditableItemBaseClass)
		SelectedScheme = scheme
	End Sub
End Class
