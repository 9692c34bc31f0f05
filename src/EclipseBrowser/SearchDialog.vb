''' <summary>
''' Editor of the search schemes in AsmSearchSchemes: pick or make a scheme, add, change and
''' remove its entries, and save it. Entry selection works on AsmCurrentSearchScheme, so the
''' scheme being edited is made current, and the previous one is put back on closing.
''' </summary>
Public Class SearchDialog
    Private MyPreviousScheme As SearchScheme
    ' The comparisons offered for the chosen item, in the order of ComparisonCombo.
    Private MyComparisons() As EComparisons

    Private Sub SearchDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MyPreviousScheme = AsmCurrentSearchScheme
        For Each xe As XElement In SearchableItemsXML.Elements
            GroupCombo.Items.Add(xe.@NAME)
        Next
        AndOrCombo.Items.AddRange({"AND", "OR"})
        Func1Combo.Items.AddRange(AvgMaxMinStrings)
        Func2Combo.Items.AddRange(AvgMaxMinStrings)
        ' Index 0 stands for NONE (-1), so an index is the event's value plus one.
        StartEventCombo.Items.Add("None")
        StartEventCombo.Items.AddRange(EventNames)
        EndEventCombo.Items.Add("None")
        EndEventCombo.Items.AddRange(EventNames)
        AndOrCombo.SelectedIndex = 0
        Func1Combo.SelectedIndex = EAvgMaxMin.MAX
        Func2Combo.SelectedIndex = EAvgMaxMin.MAX
        StartEventCombo.SelectedIndex = 0
        EndEventCombo.SelectedIndex = 0
        GroupCombo.SelectedIndex = 0
        SchemeCombo.Items.AddRange(AsmSearchSchemes.GetNames())
        If AsmCurrentSearchScheme IsNot Nothing Then SchemeCombo.SelectedItem = AsmCurrentSearchScheme.GetName()
        If SchemeCombo.SelectedIndex < 0 AndAlso SchemeCombo.Items.Count > 0 Then SchemeCombo.SelectedIndex = 0
    End Sub

    Private Sub SearchDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ClearSelection()
        AsmCurrentSearchScheme = MyPreviousScheme
    End Sub

    Private Sub SchemeCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchemeCombo.SelectedIndexChanged
        ClearSelection()
        AsmCurrentSearchScheme = AsmSearchSchemes.GetScheme(SchemeCombo.SelectedItem)
        ShowEntries()
    End Sub

    Private Sub NewSchemeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewSchemeBtn.Click
        Dim name As String = NewNameTB.Text.Trim()
        If name.Length = 0 Then Exit Sub
        ' A name already in the list just selects that scheme. A new scheme is written by Save.
        If Not AsmSearchSchemes.Contains(name) Then
            AsmSearchSchemes.AddScheme(New SearchScheme(name))
            SchemeCombo.Items.Add(name)
        End If
        SchemeCombo.SelectedItem = name
    End Sub

    ''' <summary>
    ''' One row per entry. Entries of a group are joined by their own AND/OR, and a group is
    ''' joined to the groups before it by the AND/OR of its first entry.
    ''' </summary>
    Private Sub ShowEntries()
        ' Clearing the list can clear the selection, so it is read first.
        Dim selected As SearchSchemeEntry = GetSelectedSchemeEntry()
        EntryListView.Items.Clear()
        Dim group As Integer = 0
        For Each head As SearchSchemeEntry In AsmCurrentSearchScheme.MySearchSchemeEntries
            group += 1
            Dim se As SearchSchemeEntry = head
            While se IsNot Nothing
                Dim item As ListViewItem = EntryListView.Items.Add(group.ToString())
                ' The first entry is joined to nothing, so its AND/OR is not shown.
                item.SubItems.Add(If(EntryListView.Items.Count = 1, "", se.GetAndOrString()))
                item.SubItems.Add(se.MyXERef.ToString())
                item.SubItems.Add(ComparisonStrings(se.ComparisonOperator))
                item.SubItems.Add(se.ComparisonItem.ToString())
                If TypeOf se Is SearchSchemeTimeSeriesEntry Then
                    item.SubItems.Add(AvgMaxMinStrings(se.FirstFunction) & "," & AvgMaxMinStrings(se.SecondFunction))
                    item.SubItems.Add(StartEventCombo.Items(se.FirstEvent + 1) & " - " & EndEventCombo.Items(se.SecondEvent + 1))
                End If
                item.Tag = se
                If se Is selected Then item.Selected = True
                se = se.MyNextSchemeEntry
            End While
        Next
    End Sub

    Private Sub EntryListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntryListView.SelectedIndexChanged
        ClearSelection()
        If EntryListView.SelectedItems.Count = 0 Then Exit Sub
        Dim se As SearchSchemeEntry = EntryListView.SelectedItems(0).Tag
        se.Selected = True
        ' The fields show the selected entry, ready to be changed.
        GroupCombo.SelectedIndex = SearchableItemsXML.Elements.ToList().IndexOf(se.MyXERef.MyXE.Parent)
        ItemCombo.SelectedItem = se.MyXERef
        AndOrCombo.SelectedItem = se.GetAndOrString()
        ComparisonCombo.SelectedIndex = Array.IndexOf(MyComparisons, se.ComparisonOperator)
        ValueTB.Text = se.ComparisonItem.ToString()
        Func1Combo.SelectedIndex = se.FirstFunction
        Func2Combo.SelectedIndex = se.SecondFunction
        StartEventCombo.SelectedIndex = se.FirstEvent + 1
        EndEventCombo.SelectedIndex = se.SecondEvent + 1
    End Sub

    Private Sub GroupCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupCombo.SelectedIndexChanged
        ItemCombo.Items.Clear()
        Dim group As XElement = SearchableItemsXML.Elements.ElementAt(GroupCombo.SelectedIndex)
        For Each xe As XElement In group.Elements
            ' An item with token prefixes (L/R) is listed once per prefix.
            Dim tokens As String = GlobalUtilities.Utils.GetString(xe.@TOKENPREFIX, group.@TOKENPREFIX)
            If String.IsNullOrEmpty(tokens) Then
                ItemCombo.Items.Add(New XElementEx(xe))
            Else
                For Each t As String In tokens.Split("/"c)
                    ItemCombo.Items.Add(New XElementEx(xe, t))
                Next
            End If
        Next
        ItemCombo.SelectedIndex = 0
    End Sub

    Private Sub ItemCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemCombo.SelectedIndexChanged
        Dim type As ESearchItemTypes = GetSearchItemType(CType(ItemCombo.SelectedItem, XElementEx).MyXE)
        Select Case type
            Case ESearchItemTypes.Text
                MyComparisons = StringComparisons
            Case ESearchItemTypes.DateTime
                MyComparisons = DateComparisons
            Case Else
                MyComparisons = NumberComparisons
        End Select
        ComparisonCombo.Items.Clear()
        For Each c As EComparisons In MyComparisons
            ComparisonCombo.Items.Add(ComparisonStrings(c))
        Next
        ComparisonCombo.SelectedIndex = 0
        ' Functions and events belong to time series only.
        Func1Combo.Enabled = (type = ESearchItemTypes.TimeSeries)
        Func2Combo.Enabled = Func1Combo.Enabled
        StartEventCombo.Enabled = Func1Combo.Enabled
        EndEventCombo.Enabled = Func1Combo.Enabled
    End Sub

    ''' <summary>
    ''' A new entry from the fields. Text and date entries have only an XML constructor, so they
    ''' are read from the element that AddXMLAttributes would write for them.
    ''' </summary>
    Private Function CreateEntry() As SearchSchemeEntry
        Dim xeRef As XElementEx = CType(ItemCombo.SelectedItem, XElementEx)
        Dim comparison As EComparisons = MyComparisons(ComparisonCombo.SelectedIndex)
        Dim value As SType = SType.CreateType(CStr(ValueTB.Text))
        Dim type As ESearchItemTypes = GetSearchItemType(xeRef.MyXE)
        Dim entry As SearchSchemeEntry
        If type = ESearchItemTypes.Number Then
            entry = New SearchSchemeNumberEntry(xeRef, comparison, value)
        ElseIf type = ESearchItemTypes.TimeSeries Then
            entry = New SearchSchemeTimeSeriesEntry(xeRef, comparison, value, StartEventCombo.SelectedIndex - 1, _
                EndEventCombo.SelectedIndex - 1, Func1Combo.SelectedIndex, Func2Combo.SelectedIndex)
        Else
            Dim xe As New XElement(If(type = ESearchItemTypes.Text, "TextEntry", "DateTimeEntry"))
            xe.@ID = xeRef.MyXE.Parent.@ID & xeRef.MyXE.@ID & xeRef.MyTokenPrefix
            xe.@ComparisonOperator = comparison.ToString()
            value.SetXMLAttribute(xe)
            entry = SearchSchemeEntry.CreateSchemeEntryFromXML(xe)
        End If
        entry.MyLogicalOperatorIsAnd = (AndOrCombo.SelectedIndex = 0)
        Return entry
    End Function

    ''' <summary>
    ''' Puts replacement, or nothing, where entry stands: first in its group or after the entry
    ''' before it.
    ''' </summary>
    Private Sub ReplaceEntry(ByVal entry As SearchSchemeEntry, ByVal replacement As SearchSchemeEntry)
        Dim entries As List(Of SearchSchemeEntry) = AsmCurrentSearchScheme.MySearchSchemeEntries
        For i As Integer = 0 To entries.Count - 1
            If entries(i) Is entry Then
                If replacement Is Nothing Then entries.RemoveAt(i) Else entries(i) = replacement
                Exit Sub
            End If
            Dim se As SearchSchemeEntry = entries(i)
            While se.MyNextSchemeEntry IsNot Nothing
                If se.MyNextSchemeEntry Is entry Then
                    se.MyNextSchemeEntry = replacement
                    Exit Sub
                End If
                se = se.MyNextSchemeEntry
            End While
        Next
    End Sub

    ' Add starts a new group at the end; Add to group puts the entry after the selected one.
    Private Sub AddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBtn.Click
        Dim entry As SearchSchemeEntry = CreateEntry()
        AsmCurrentSearchScheme.MySearchSchemeEntries.Add(entry)
        entry.Selected = True
        ShowEntries()
    End Sub

    Private Sub AddToGroupBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToGroupBtn.Click
        Dim selected As SearchSchemeEntry = GetSelectedSchemeEntry()
        If selected Is Nothing Then Exit Sub
        Dim entry As SearchSchemeEntry = CreateEntry()
        entry.MyNextSchemeEntry = selected.MyNextSchemeEntry
        selected.MyNextSchemeEntry = entry
        entry.Selected = True
        ShowEntries()
    End Sub

    Private Sub ChangeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeBtn.Click
        Dim selected As SearchSchemeEntry = GetSelectedSchemeEntry()
        If selected Is Nothing Then Exit Sub
        Dim entry As SearchSchemeEntry = CreateEntry()
        entry.MyNextSchemeEntry = selected.MyNextSchemeEntry
        ReplaceEntry(selected, entry)
        entry.Selected = True
        ShowEntries()
    End Sub

    Private Sub RemoveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveBtn.Click
        Dim selected As SearchSchemeEntry = GetSelectedSchemeEntry()
        If selected Is Nothing Then Exit Sub
        ' The next entry of its group takes its place.
        ReplaceEntry(selected, selected.MyNextSchemeEntry)
        ShowEntries()
    End Sub

    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
        AsmCurrentSearchScheme.Save()
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
