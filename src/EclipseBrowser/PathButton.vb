Partial Friend Class PathButton
    Inherits System.Windows.Forms.Button

    'Events
    Public Event ArrowClicked(ByRef lve As ListViewEntry)
    Public Event ButtonClicked(ByRef lve As ListViewEntry)

    'Private Consts
    Private Const ArrowButtonWidth As Integer = 12
    Private Const RightSideMargin As Integer = 4

    'Private data
    Private MyList As New List(Of PathButtonItem)
    Private MyIsClicked As Boolean = False
    Private MyWidth As Integer = 0

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Clears the list of path items
    ''' </summary>
    Public Sub ClearItems()
        MyList.Clear()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Inserts an item into the path button
    ''' </summary>
    ''' <param name="lve">An entry to add to the path</param>
    Public Sub InsertItem(ByRef lve As ListViewEntry)
        ' New items go to the front, so the last item inserted comes first in list order.
        MyList.Insert(0, New PathButtonItem(lve))
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Gets the number of items in this path button
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer
        Get
            Return MyList.Count
        End Get
    End Property

    ''' <summary>
    ''' Finds the left coord of the button given an entry, or 0 if not found
    ''' </summary>
    ''' <param name="lve">The entry to find</param>
    ''' <returns>The left value of the path button</returns>
    Public Function GetItemPosition(ByRef lve As ListViewEntry) As Integer
        For Each MyPathButtonItem As PathButtonItem In MyList
            If MyPathButtonItem.Entry Is lve Then
                Return MyPathButtonItem.Rect.Left
            End If
        Next

        ' A found item whose left edge is 0 also returns 0, so callers cannot tell it from not
        ' found.
        Return 0
    End Function

    ''' <summary>
    ''' Gets the overall width, so parent can resize
    ''' </summary>
    ''' <value>The width of all items together</value>
    Public ReadOnly Property AllButtonWidth() As Integer
        Get
            Return MyWidth
        End Get
    End Property

    ''' <summary>
    ''' Clears the items
    ''' </summary>
    Public Sub Clear()
        MyList.Clear()
        Me.Invalidate()
    End Sub

    Public Sub ResetArrowButtons()
        For Each MyPathButtonItem As PathButtonItem In MyList
            MyPathButtonItem.ArrowClicked = False
        Next
        Me.Invalidate()
    End Sub

#Region "Drawing"

    Private Function GetTotalWidth(ByRef g As Graphics, ByRef strings() As String) As Integer
        ' Starts with one pixel per string plus one. Each non-empty string then adds its text
        ' width plus 16 (arrow 12 + margin 4). For example, strings measuring 40 and 60 give 3 +
        ' 56 + 76 = 135.
        Dim x As Integer = strings.Length + 1
        For Each s As String In strings
            ' Empty strings add no width but still count in the starting pixels.
            If String.IsNullOrEmpty(s) Then Continue For
            x += g.MeasureString(s, Me.Font).Width + ArrowButtonWidth + RightSideMargin
        Next

        Return x
    End Function

    ''' <summary>
    ''' Lays the items out from left to right, each an arrow zone of ArrowButtonWidth followed by
    ''' its name and RightSideMargin, one pixel apart, and draws them. An item's shades show when the
    ''' mouse is over it; the arrow glows over the arrow zone and points down once clicked.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pevent)
        Dim g As Graphics = pevent.Graphics
        Dim names(MyList.Count - 1) As String
        For i As Integer = 0 To MyList.Count - 1
            names(i) = MyList(i).Entry.Name
        Next
        MyWidth = GetTotalWidth(g, names)

        Dim x As Integer = 1
        For i As Integer = 0 To MyList.Count - 1
            Dim item As PathButtonItem = MyList(i)
            Dim w As Integer = 0
            If Not String.IsNullOrEmpty(names(i)) Then
                w = CInt(g.MeasureString(names(i), Me.Font).Width) + ArrowButtonWidth + RightSideMargin
            End If
            item.Rect = New Rectangle(x, 0, w, Me.Height - 1)
            If w > 0 Then
                If item.Hovers Then
                    Using b As New SolidBrush(item.Colour)
                        g.FillRectangle(b, item.Rect)
                    End Using
                    Using p As New Pen(item.DarkColour)
                        g.DrawRectangle(p, item.Rect)
                    End Using
                End If
                Dim arrow As Integer = If(item.ArrowClicked, 2, If(item.HoverArrow, 1, 0))
                If arrow < ArrowList.Images.Count Then
                    Dim img As Image = ArrowList.Images(arrow)
                    g.DrawImage(img, x + (ArrowButtonWidth - img.Width) \ 2, (Me.Height - img.Height) \ 2)
                End If
                Using b As New SolidBrush(If(item.Hovers, item.DarkestColour, Me.ForeColor))
                    g.DrawString(names(i), Me.Font, b, x + ArrowButtonWidth, (Me.Height - Me.Font.Height) \ 2)
                End Using
            End If
            x += w + 1
        Next
    End Sub

    Private Sub EvaluateMousePosition()
        Dim pt As Point = Me.PointToClient(Control.MousePosition)

        For i As Integer = 0 To MyList.Count - 1
            If MyList(i).Rect.Contains(pt) Then
                MyList(i).Hovers = True

                ' The arrow zone is the leftmost ArrowButtonWidth (12) pixels of each item's
                ' rectangle.
                If pt.X - MyList(i).Rect.Left < ArrowButtonWidth Then
                    MyList(i).HoverArrow = True
                Else
                    MyList(i).HoverArrow = False
                End If
            Else
                MyList(i).Hover = False
                MyList(i).HoverArrow = False
            End If
        Next
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        EvaluateMousePosition()
        Me.Invalidate()
        MyBase.OnMouseMove(mevent)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        ' Clears arrow marks left over from the previous visit before hover is recomputed.
        ResetArrowButtons()
        EvaluateMousePosition()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        For i As Integer = 0 To MyList.Count - 1
            MyList(i).Hover = False
            MyList(i).HoverArrow = False
        Next
        MyIsClicked = False
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        If mevent.Button = Windows.Forms.MouseButtons.Left Then
            MyIsClicked = True
        End If
        MyBase.OnMouseDown(mevent)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        ' Only a left press that began over this control reaches here with MyIsClicked set;
        ' leaving the control clears it, so releasing elsewhere raises nothing.
        If MyIsClicked Then
            MyIsClicked = False
            Dim i As Integer
            For i = 0 To MyList.Count - 1
                ' At most one event per click. The arrow zone takes precedence over the item body,
                ' and the first matching item in list order wins.
                If MyList(i).HoverArrow Then
                    ' This stays set until ResetArrowButtons runs, which happens on the next mouse
                    ' enter.
                    MyList(i).ArrowClicked = True
                    RaiseEvent ArrowClicked(MyList(i).Entry)
                    Exit For
                ElseIf MyList(i).Hover Then
                    RaiseEvent ButtonClicked(MyList(i).Entry)
                    Exit For
                End If
            Next
        End If
        MyBase.OnMouseUp(mevent)
    End Sub

#End Region

End Class

Friend Class PathButtonItem
    Public Entry As ListViewEntry
    Public Type As ENodeTypes
    Public Colour As Color
    Public DarkColour As Color
    Public DarkestColour As Color

    Public Rect As Rectangle

    Public Property Hovers() As Boolean
        Get
            Return Hover
        End Get
        Set(ByVal value As Boolean)
            Hover = value
        End Set
    End Property

    Public Hover As Boolean
    Public HoverArrow As Boolean
    Public ArrowClicked As Boolean

    Public Sub New(ByRef lve As ListViewEntry)
        Entry = lve
        Type = lve.GetNodeType
        Hover = False
        HoverArrow = False
        ArrowClicked = False

        ' The colour table gives normal, dark and darkest shades in columns 0 to 2 for each node
        ' type.
        Colour = EclipseTypeColours(Type, 0)
        DarkColour = EclipseTypeColours(Type, 1)
        DarkestColour = EclipseTypeColours(Type, 2)

        Rect = Nothing
    End Sub

End Class
