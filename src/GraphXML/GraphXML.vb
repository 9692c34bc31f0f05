' Reads and edits a page element whose Graph children each describe one item, converting between
' those children and QuickViewItem objects. GraphXMLPage keeps a reference to the element passed
' to its constructor, so every add, remove, title or hidden change alters the caller's element in
' place. QuickViewItem parses a Graph element's attributes, falling back to defaults, and GetXML
' writes the same attributes back, so GetItem and AddItem round-trip through that attribute
' format.
Imports System.Windows.Data
Imports System.Windows.Media

Public Class GraphXMLLayout

End Class

Public Class GraphXMLPage
    Private MyXML As XElement

    Public Sub New(ByRef xe As XElement)
        MyXML = xe
    End Sub

    ''' <summary>
    ''' Each call creates a new Binding whose source is the page element, so the path is resolved
    ''' against that element.
    ''' </summary>
    Public Function GetXMLBinding(ByVal path As String) As Binding
        Dim x As New Binding(path)
        x.Source = MyXML
        Return x
    End Function

    Public Function GraphCount() As Integer
        Return (From graph In MyXML.Elements("Graph")) _
               .Count()
    End Function

    ''' <summary>
    ''' The item is built from the element's attributes, so later edits to it do not reach the XML
    ''' unless it is added again.
    ''' </summary>
    Public Function GetItem(ByVal index As Integer) As QuickViewItem
        Return New QuickViewItem((From graph In MyXML.Elements("Graph") _
                                 Select graph)(index))
    End Function

    Public Function GetName(ByVal index As Integer) As String
        Return (From graph In MyXML.Elements("Graph") _
                Select graph)(index).@Name
    End Function

    Public Function GetTitle() As String
        Return MyXML.@Title
    End Function

    Public Sub SetTitle(ByVal title As String)
        MyXML.@Title = title
    End Sub

    Public Sub AddItem(ByRef qvi As QuickViewItem)
        MyXML.Add(qvi.GetXML())
    End Sub

    Public Sub RemoveItem(ByRef qvi As QuickViewItem)
        Dim itemName As String = qvi.Name()

        ' The search covers all descendants, not only direct children, and matches on the Name
        ' attribute alone.
        Dim _result = From graph In MyXML.Descendants("Graph") _
                      Where graph.@Name = itemName _
                      Select graph

        ' With no match nothing happens; with duplicate names only the first match is removed.
        If _result.Count > 0 Then
            _result(0).Remove()
        End If
    End Sub

    Public Sub SetHidden(ByVal bHidden As Boolean)
        MyXML.@Hidden = CStr(bHidden)
    End Sub

    ''' <summary>
    ''' A missing Hidden attribute counts as not hidden; SetHidden stores CStr output, which CBool
    ''' parses back.
    ''' </summary>
    Public Function IsHidden() As Boolean
        Dim hidden As String = MyXML.@Hidden
        If hidden Is Nothing Then
            hidden = "False"
        End If
        Return CBool(hidden)
    End Function
End Class

Public Class QuickViewItem

    Private MyName As String
    Private MyC3DToken As String
    Private MyComponent As Integer
    Private MyColour As Color
    Private MyLineThickness As Double
    Private MyIsSelected As Boolean

    Public ReadOnly Property Myself() As QuickViewItem
        Get
            Return Me
        End Get
    End Property

    Public Property Name() As String
        Get
            Return MyName
        End Get
        Set(ByVal value As String)
            MyName = value
        End Set
    End Property

    Public Property C3DToken() As String
        Get
            Return MyC3DToken
        End Get
        Set(ByVal value As String)
            MyC3DToken = value
        End Set
    End Property

    Public Property Component() As Integer
        Get
            Return MyComponent
        End Get
        Set(ByVal value As Integer)
            MyComponent = value
        End Set
    End Property

    Public Property LineThickness() As Double
        Get
            Return MyLineThickness
        End Get
        Set(ByVal value As Double)
            MyLineThickness = value
        End Set
    End Property

    Public Property Colour() As Color
        Get
            Return MyColour
        End Get
        Set(ByVal value As Color)
            MyColour = value
        End Set
    End Property

    Public Property IsSelected() As Boolean
        Get
            Return MyIsSelected
        End Get
        Set(ByVal value As Boolean)
            MyIsSelected = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Missing attributes fall back to defaults: an empty name and token, component 1, and
    ''' thickness 1.0 parsed with invariant culture so "1.5" reads the same in any locale.
    ''' </summary>
    Public Sub New(ByRef xe As XElement)
        Me.Name = If(xe.@Name, "")
        Me.C3DToken = If(xe.@Token, "")
        Me.Component = CInt(If(xe.@Component, "1"))
        Me.LineThickness = Double.Parse(If(xe.@LineThickness, "1.0"),
                                        System.Globalization.NumberFormatInfo.InvariantInfo)
        ' Colour is stored as space-separated bytes, e.g. "255 0 128"; any value that does not
        ' split into exactly three parts leaves Colour at its default.
        Dim _rgb() As String = If(xe.@Colour, "0 0 0").Split(New Char() {" "c})
        If _rgb.Length = 3 Then
            Me.Colour = Color.FromRgb(Byte.Parse(_rgb(0)), Byte.Parse(_rgb(1)), Byte.Parse(_rgb(2)))
        End If
    End Sub
    ''' <summary>
    ''' IsSelected is not copied, so the copy starts unselected.
    ''' </summary>
    Public Sub New(ByVal other As QuickViewItem)
        Me.Name = other.Name
        Me.C3DToken = other.C3DToken
        Me.Component = other.Component
        Me.LineThickness = other.LineThickness
        Me.Colour = other.Colour
    End Sub

    Public Function GetXML() As XElement
        ' Alpha and IsSelected are not written, so a colour read back from this element is always
        ' opaque.
        Dim _e As XElement = <Graph Name=<%= Name %> Token=<%= C3DToken %> Component=<%= Component %> LineThickness=<%= LineThickness.ToString(Globalization.NumberFormatInfo.InvariantInfo) %> Colour=<%= Colour.R.ToString() & " " & Colour.G.ToString() & " " & Colour.B.ToString() %>/>
        Return New XElement(_e)
    End Function
End Class
