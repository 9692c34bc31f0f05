' Builds a grid of 2D graph pages from one layout XElement, whose Columns, Rows, TopLabel,
' StartEvent and EndEvent attributes and GraphItem children (keyed by 1-based Row and Col)
' describe the grid. Initialize must run first, since it stores that element and the variable list
' and then calls CreateLayout. CreateLayout throws away and rebuilds every graph each time it
' runs. The add and remove buttons only rewrite the Rows or Columns attribute on the shared
' element and then rebuild. The event combos write the chosen name back to the element and pass it
' to each graph, and the C3D methods pass their call on to every GraphPage2D in the grid.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Xml.Linq
Imports System.Linq
Imports GraphXML
Imports C3DLibrary
Imports GraphPage

''' <summary>
''' Interaction logic for GraphLayout.xaml
''' </summary>
Public Class GraphLayout
    ''' <summary>
    ''' The same list instance is handed to every GraphPage2D that CreateLayout creates.
    ''' </summary>
    Private MyVariableList As List(Of QuickViewItem)
    ''' <summary>
    ''' Only the TopLabel handler checks this for Nothing, so the button and combo handlers expect
    ''' Initialize to have already run.
    ''' </summary>
    Private MyXE As XElement
    ''' <summary>
    ''' The counts cached by the last CreateLayout; the add and remove handlers work from these
    ''' rather than re-reading the attributes.
    ''' </summary>
    Private MyColCnt As Integer = 1
    Private MyRowCnt As Integer = 1

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Initialize(ByVal xe As XElement, ByRef list As List(Of QuickViewItem))
        MyVariableList = list
        MyXE = xe
        CreateLayout()
    End Sub

    ''' <summary>
    ''' Collapsed rather than Hidden, so the editing controls take no space; CreateLayout later
    ''' reads AddRowBtn's visibility back as the current edit state.
    ''' </summary>
    Public Sub SetEdit(ByVal bEditing As Boolean)
        Dim v As Visibility = If(bEditing, Visibility.Visible, Visibility.Collapsed)
        AddRowBtn.Visibility = v
        AddColBtn.Visibility = v
        TopLabelTextBox.Visibility = v
        RemRowBtn.Visibility = v
        RemColBtn.Visibility = v
        EventEditArea.Visibility = v

        Dim o As Object
        For Each o In GraphArea.Children
            If TypeOf o Is GraphPage2D Then
                CType(o, GraphPage2D).SetEdit(bEditing)
            End If
        Next o
    End Sub

    Private Sub CreateLayout()
        ' get graph infomation
        MyColCnt = If(MyXE.@Columns IsNot Nothing, CInt(MyXE.@Columns), 1)
        MyRowCnt = If(MyXE.@Rows IsNot Nothing, CInt(MyXE.@Rows), 1)
        ' The two-argument If returns the attribute, or the default text when the attribute is
        ' absent.
        TopLabel.Content = If(MyXE.@TopLabel, "Top Label")

        Dim i As Integer
        If MyXE.@StartEvent IsNot Nothing Then
            ' Maps the stored enum name to a combo index, which assumes the combo items follow the
            ' enum's name order; an unknown name gives -1 and falls back to index 0.
            i = Array.IndexOf(System.Enum.GetNames(GetType(EEventTypes)), MyXE.@StartEvent)
            If i >= 0 Then
                StartEventCombo.SelectedIndex = i
            Else
                StartEventCombo.SelectedIndex = 0
            End If
        Else
            StartEventCombo.SelectedIndex = 0
        End If

        If MyXE.@EndEvent IsNot Nothing Then
            i = Array.IndexOf(System.Enum.GetNames(GetType(EEventTypes)), MyXE.@EndEvent)
            If i >= 0 Then
                EndEventCombo.SelectedIndex = i
            Else
                EndEventCombo.SelectedIndex = 0
            End If
        Else
            EndEventCombo.SelectedIndex = 0
        End If

        GraphArea.ColumnDefinitions.Clear()
        GraphArea.RowDefinitions.Clear()
        GraphArea.Children.Clear()

        Dim c As Integer
        For c = 0 To MyColCnt - 1
            Dim colDef As New ColumnDefinition
            colDef.Width = New GridLength(1, GridUnitType.Star)
            GraphArea.ColumnDefinitions.Add(colDef)
        Next c

        Dim r As Integer
        For r = 0 To MyRowCnt - 1
            Dim rowDef As New RowDefinition
            rowDef.Height = New GridLength(1, GridUnitType.Star)
            GraphArea.RowDefinitions.Add(rowDef)
        Next r

        ' Cells are matched by string comparison, so Col="01" would not match cell 1 and would get
        ' a new default item.
        For c = 0 To MyColCnt - 1
            For r = 0 To MyRowCnt - 1
                Dim CheckItems = From p In MyXE.<GraphItem> _
                Where _
                p.@Col = (c + 1).ToString AndAlso _
                p.@Row = (r + 1).ToString _
                Select p

                Dim graphItem As XElement
                ' A missing cell gets a default item appended to MyXE, so it persists; items
                ' outside a shrunk grid stay in the XML and come back when the grid grows again,
                ' e.g. shrinking 2x2 to 2x1 keeps the Col=2 items.
                If CheckItems.Count = 0 Then
                    Dim NewItem As XElement = <GraphItem Row=<%= r + 1 %> Col=<%= c + 1 %> Title="GRAPH TITLE" XMin="0" XMax="100" YMin="0" YMax="100"></GraphItem>

                    graphItem = New XElement(NewItem)
                    MyXE.Add(graphItem)
                Else
                    ' If duplicates exist for one cell, only the first is used.
                    graphItem = CheckItems(0)
                End If

                Dim graph As New GraphPage2D(MyVariableList, New GraphXMLPage(graphItem))

                GraphArea.Children.Add(graph)
                graph.SetValue(Grid.ColumnProperty, c)
                graph.SetValue(Grid.RowProperty, r)
                graph.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
                graph.VerticalAlignment = Windows.VerticalAlignment.Stretch

                ' The combos were set before this graph existed, so it takes their events here.
                graph.SetStartEvent(CType(StartEventCombo.SelectedIndex, EEventTypes))
                graph.SetEndEvent(CType(EndEventCombo.SelectedIndex, EEventTypes))
                graph.Init()
            Next r
        Next c
        ' Reapplies the current edit state to the newly created graphs.
        SetEdit(AddRowBtn.Visibility = Visibility.Visible)
    End Sub

    Private Sub AddRowBtn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles AddRowBtn.Click
        ' MyRowCnt is not changed here; CreateLayout re-reads it from the attribute just written.
        MyXE.@Rows = (MyRowCnt + 1).ToString
        CreateLayout()
    End Sub

    Private Sub AddColBtn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles AddColBtn.Click
        MyXE.@Columns = (MyColCnt + 1).ToString
        CreateLayout()
    End Sub

    Private Sub RemColBtn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RemColBtn.Click
        ' Floors at one column, so a 1-column grid stays at 1.
        MyXE.@Columns = If(MyColCnt <= 1, "1", (MyColCnt - 1).ToString)
        CreateLayout()
    End Sub

    Private Sub RemRowBtn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RemRowBtn.Click
        MyXE.@Rows = If(MyRowCnt <= 1, "1", (MyRowCnt - 1).ToString)
        CreateLayout()
    End Sub

    ''' <summary>
    ''' Each graph receives the same array.
    ''' </summary>
    Public Sub SelectC3Ds(ByRef selectedC3Ds() As C3DFile)
        Dim o As Object
        For Each o In GraphArea.Children
            If TypeOf o Is GraphPage2D Then
                CType(o, GraphPage2D).SelectC3Ds(selectedC3Ds)
            End If
        Next o
    End Sub

    Public Sub AddC3D(ByRef c3d As C3DFile)
        Dim o As Object
        For Each o In GraphArea.Children
            If TypeOf o Is GraphPage2D Then
                CType(o, GraphPage2D).AddC3D(c3d)
            End If
        Next o
    End Sub

    Public Sub RemoveC3D(ByRef c3d As C3DFile)
        Dim o As Object
        For Each o In GraphArea.Children
            If TypeOf o Is GraphPage2D Then
                CType(o, GraphPage2D).RemoveC3D(c3d)
            End If
        Next o
    End Sub

    Public Sub RemoveAllC3Ds()
        Dim o As Object
        For Each o In GraphArea.Children
            If TypeOf o Is GraphPage2D Then
                CType(o, GraphPage2D).RemoveAllC3Ds()
            End If
        Next o
    End Sub

    Private Sub StartEventCombo_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs) Handles StartEventCombo.SelectionChanged
        ' Stores the enum name rather than the index, which CreateLayout maps back through
        ' Array.IndexOf on reload.
        MyXE.@StartEvent = CType(StartEventCombo.SelectedIndex, EEventTypes).ToString

        Dim o As Object
        For Each o In GraphArea.Children
            If TypeOf o Is GraphPage2D Then
                CType(o, GraphPage2D).SetStartEvent(CType(StartEventCombo.SelectedIndex, EEventTypes))
            End If
        Next o
    End Sub

    Private Sub EndEventCombo_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles EndEventCombo.SelectionChanged
        MyXE.@EndEvent = CType(EndEventCombo.SelectedIndex, EEventTypes).ToString

        Dim o As Object
        For Each o In GraphArea.Children
            If TypeOf o Is GraphPage2D Then
                CType(o, GraphPage2D).SetEndEvent(CType(EndEventCombo.SelectedIndex, EEventTypes))
            End If
        Next o
    End Sub

    ''' <summary>
    ''' Only the XML changes here; TopLabel.Content is refreshed the next time CreateLayout runs.
    ''' </summary>
    Private Sub TopLabelTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles TopLabelTextBox.TextChanged
        If MyXE IsNot Nothing Then
            MyXE.@TopLabel = TopLabelTextBox.Text
        End If
    End Sub

End Class
