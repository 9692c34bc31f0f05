' Builds a dialog listing one subject's measurements, read from two files that share a base path:
' an XML file whose visible StaticParameter elements supply named values and the model name, and a
' text file of name=value lines. Each name is folded into a SubjectMeasurement, which groups left,
' right and general context values under one base name; lookups go through its Equals override
' that accepts a string. On Load the form hosts a 3D workspace, loads the subject into it when the
' XML file exists, and fills a list view whose cells are coloured by which contexts a measurement
' holds. A progress bar that draws "value/maximum" text is also defined here.
Imports System.IO

Public Class SubjectView

    ''' <summary>
    ''' Starts empty so the first ReDim Preserve gives one slot; grown by exactly one slot per new
    ''' base name.
    ''' </summary>
    Private MySubjectMeasurements() As SubjectMeasurement = {}
    ''' <summary>
    ''' Declared as Object, so LoadSubject is late-bound and resolved at run time.
    ''' </summary>
    Private WithEvents MyWkspc As Object
    Private MyPath As String

    Public Sub New(ByVal SubjectName As String, ByVal Path As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Path has no extension; each source file is found by appending its extension.
            MyPath = Path
            SubjectNameTB.Text = SubjectName

            ' Get the labelling template and material properties
            If System.IO.File.Exists(Path & Globals.ExtensionsList(Globals.EFileExtensions.VSK)) Then
                Dim MyXDoc As XDocument = XDocument.Load(Path & Globals.ExtensionsList(Globals.EFileExtensions.VSK))
                With MyXDoc.Root
                    LabellingTemplateTB.Text = .@MODEL
                    ' An element with no HIDDEN attribute yields Nothing, which is not "0", so it
                    ' is excluded.
                    Dim StaticParameters = From StaticParameter In .Descendants("StaticParameter") _
                         Where StaticParameter.@HIDDEN = "0" _
                         Select StaticParameter

                    ' A parse failure ends the XML pass, but measurements added before it are
                    ' kept.
                    Try
                        For Each StaticParameter As XElement In StaticParameters
                            If Not String.IsNullOrEmpty(StaticParameter.@NAME) Then
                                ' PositiveInfinity marks a parameter with no VALUE; GetValue shows
                                ' it as an empty cell.
                                Dim PValue As Double = Double.PositiveInfinity
                                If Not StaticParameter.@VALUE Is Nothing Then PValue = Double.Parse(StaticParameter.@VALUE, System.Globalization.NumberFormatInfo.InvariantInfo)
                                ' Array.IndexOf calls each element's Equals with the name string,
                                ' which strips the context prefix, so names differing only in
                                ' context land in the same measurement.
                                If Not Array.IndexOf(MySubjectMeasurements, StaticParameter.@NAME) >= 0 Then
                                    ' The upper bound equals the old count, so the length grows by
                                    ' one: 3 elements become 4 and the new one sits at index 3.
                                    ReDim Preserve MySubjectMeasurements(MySubjectMeasurements.Count)
                                    MySubjectMeasurements(MySubjectMeasurements.Count - 1) = New SubjectMeasurement(StaticParameter.@NAME, PValue)
                                Else
                                    MySubjectMeasurements(Array.IndexOf(MySubjectMeasurements, StaticParameter.@NAME)).Add(StaticParameter.@NAME, PValue)
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End With

            End If

            ' Add any static parameters from the subject file
            If System.IO.File.Exists(Path & Globals.ExtensionsList(Globals.EFileExtensions.MP)) Then
                Dim MyStream As StreamReader = System.IO.File.OpenText(Path & Globals.ExtensionsList(Globals.EFileExtensions.MP))
                Do While MyStream.EndOfStream = False
                    ' The Try is per line, so a malformed line is skipped and reading continues.
                    Try
                        Dim ln As String = MyStream.ReadLine
                        ' Only lines with exactly one '=' give two parts; others are ignored.
                        Dim rslt() As String = ln.Split("="c)
                        If rslt.Length = 2 Then

                            Dim ParamName As String = rslt(0).Trim
                            ' "$%" names are skipped; a single leading '$' is dropped, so "$Foo =
                            ' 1.5" gives name "Foo" and value 1.5. An empty name throws on
                            ' Chars(0) and the line is skipped.
                            If ParamName.StartsWith("$%") Then Continue Do
                            If ParamName.Chars(0) = "$"c Then ParamName = ParamName.Substring(1)

                            ' Invariant culture makes "1.5" parse the same on any locale; text
                            ' that is not a number throws and skips the line.
                            Dim value As Double = Double.Parse(rslt(1).Trim, System.Globalization.NumberFormatInfo.InvariantInfo)

                            ' Make sure parameter is not a duplicate
                            If Array.IndexOf(MySubjectMeasurements, ParamName) >= 0 Then
                                ' Add replaces the value for an existing context, so a text-file
                                ' value overrides an XML value with the same name.
                                MySubjectMeasurements(Array.IndexOf(MySubjectMeasurements, ParamName)).Add(ParamName, value)
                            Else
                                ReDim Preserve MySubjectMeasurements(MySubjectMeasurements.Count)
                                MySubjectMeasurements(MySubjectMeasurements.Count - 1) = New SubjectMeasurement(ParamName, value)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Loop
                MyStream.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub UpdateListView()
        SubMeasListView.Items.Clear()

        ' Items are cleared and appended in array order, so item index ind matches measurement
        ' ind.
        For ind As Integer = 0 To MySubjectMeasurements.Count - 1
            SubMeasListView.AddObject(MySubjectMeasurements(ind))
            ' Needed for the per-cell BackColor below to show; otherwise the row style is used.
            SubMeasListView.Items(ind).UseItemStyleForSubItems = False
            SubMeasListView.Items(ind).SubItems(1).BackColor = MySubjectMeasurements(ind).ColourGeneral
            SubMeasListView.Items(ind).SubItems(2).BackColor = MySubjectMeasurements(ind).ColourLeft
            SubMeasListView.Items(ind).SubItems(3).BackColor = MySubjectMeasurements(ind).ColourRight
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SubjectView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Built at Load rather than in the constructor; the three image paths come from the
        ' program data folder.
        MyWkspc = New Workspace.Workspace3D( _
            System.IO.Path.Combine(Preferences.GetProgramDataFolder, "viconlogo.png"), _
            System.IO.Path.Combine(Preferences.GetProgramDataFolder, "WoodenFloor.PNG"), _
            System.IO.Path.Combine(Preferences.GetProgramDataFolder, "Asphalt.jpg"), _
            False)
        WorkspaceCtrl.Child = MyWkspc
        If System.IO.File.Exists(MyPath & Globals.ExtensionsList(Globals.EFileExtensions.VSK)) Then
            ' LoadSubject is given the base path, not a file name.
            MyWkspc.LoadSubject(MyPath)
        End If
        ' Runs after the constructor has gathered the measurements.
        UpdateListView()
    End Sub
End Class

''' <summary>
''' Holds one base name with values per context in parallel arrays: MyContexts(i) names the context
''' of MyValues(i).
''' </summary>
Public Class SubjectMeasurement
    Private MyName As String
    Private MyValues() As Double = {}
    Private MyContexts() As String = {}

    Public Sub New(ByVal name As String, ByVal value As Double)
        Add(name, value)
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Name = MyName
        End Get
    End Property

    Private Function GetValue(ByVal index As Integer) As String
        ' The argument selects a context string (0 for ValueLeft, 1 for ValueRight, 2 for
        ' ValueGeneral) and is then reused as that context's position in MyContexts.
        index = Array.IndexOf(MyContexts, Globals.ContextStrings(index))
        If index < 0 Then Return ""
        If MyValues.Length >= index Then
            If MyValues(index) = Double.PositiveInfinity Then Return ""
            Return MyValues(index).ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
        Else
            Return ""
        End If
    End Function

    Public Property ValueLeft() As String
        Get
            Return GetValue(0)
        End Get
        Set(ByVal setvalue As String)
        End Set
    End Property

    Public Property ValueRight() As String
        Get
            Return GetValue(1)
        End Get
        Set(ByVal setvalue As String)
        End Set
    End Property

    Public Property ValueGeneral() As String
        Get
            Return GetValue(2)
        End Get
        Set(ByVal setvalue As String)
        End Set
    End Property

    ''' <summary>
    ''' The colour reports whether the context is present: the context's colour when held,
    ''' InvalidColour when not.
    ''' </summary>
    Public ReadOnly Property ColourLeft() As Color
        Get
            If Array.IndexOf(MyContexts, Globals.ContextStrings(0)) < 0 Then
                Return Globals.InvalidColour
            End If
            Return Globals.ContextColours(0)
        End Get
    End Property

    Public ReadOnly Property ColourRight() As Color
        Get
            If Array.IndexOf(MyContexts, Globals.ContextStrings(1)) < 0 Then
                Return Globals.InvalidColour
            End If
            Return Globals.ContextColours(1)
        End Get
    End Property

    Public ReadOnly Property ColourGeneral() As Color
        Get
            If Array.IndexOf(MyContexts, Globals.ContextStrings(2)) < 0 Then
                Return Globals.InvalidColour
            End If
            Return Globals.ContextColours(2)
        End Get
    End Property

    ''' <summary>
    ''' ContextStrings are tried in order and the first match wins, either on the full prefix or on
    ''' a shared first letter followed by an uppercase letter, so with a context beginning "L",
    ''' "LKnee" becomes "Knee". With no match the name is unchanged and "" is returned. The second
    ''' rule reads Chars(1), so a name shorter than two characters that reaches it throws.
    ''' </summary>
    Private Function ReturnContextAndRemoveContextFromName(ByRef name As String) As String
        Dim Names() As String = Globals.ContextStrings
        For Each Nm As String In Names
            If name.StartsWith(Nm) = True Then
                name = name.Substring(Nm.Length)
                Return Nm
            ElseIf name.Chars(0) = Nm.Chars(0) AndAlso Char.IsUpper(name.Chars(1)) Then
                name = name.Substring(1)
                Return Nm
            End If
        Next
        Return ""
    End Function

    Public Sub Add(ByVal name As String, ByVal value As Double)
        ' An unmatched name gets context "", which is stored like any other context.
        Dim context = ReturnContextAndRemoveContextFromName(name)
        If Array.IndexOf(MyContexts, context) < 0 Then
            ReDim Preserve MyContexts(MyContexts.Length)
            ReDim Preserve MyValues(MyValues.Length)
            MyContexts(MyContexts.Length - 1) = context
            MyValues(MyValues.Length - 1) = value
        Else
            MyValues(Array.IndexOf(MyContexts, context)) = value
        End If
        ' Set on every call; after stripping, each name added here has the same base name.
        MyName = name
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is String Then
            Dim name As String = CType(obj, String)
            ReturnContextAndRemoveContextFromName(name)
            ' A string argument is stripped of its context before comparison, so IndexOf matches
            ' it by base name.
            Equals = name = MyName
            Exit Function
        ElseIf TypeOf obj Is SubjectMeasurement Then
            ' Two measurements are equal only when they are the same instance.
            Equals = obj Is Me
            Exit Function
        Else
            Equals = False
            Exit Function
        End If
    End Function
End Class

Public Class TextProgressbar : Inherits ProgressBar

    Public Sub New()
        ' UserPaint hands all drawing to OnPaint; double buffering avoids flicker on each value
        ' change.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint _
            Or ControlStyles.DoubleBuffer, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rect As Rectangle = ClientRectangle
        Dim g As Graphics = e.Graphics
        If ProgressBarRenderer.IsSupported Then ProgressBarRenderer.DrawHorizontalBar(g, rect) Else ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Sunken)
        ' Shrinks the fill area by 3 pixels on each side so chunks sit inside the border.
        rect.Inflate(-3, -3)
        If Value > 0 Then
            ' The fill width is proportional to progress: a width of 200 at Value 50 of Maximum
            ' 100 gives 100.
            Dim clip As New Rectangle(rect.X, rect.Y, _
                CInt(rect.Width * Value / Maximum), _
                rect.Height)

            If ProgressBarRenderer.IsSupported Then ProgressBarRenderer.DrawHorizontalChunks(g, clip) Else g.FillRectangle(SystemBrushes.Highlight, clip)
        End If

        Dim progressText As String = Value.ToString() & "/" & Maximum.ToString()
        ' Uses the parent's font, so the bar must have a parent when it paints.
        Dim fnt As Font = Me.Parent.Font
        Dim textSize As SizeF = g.MeasureString(progressText, fnt)
        ' Subtracting half the measured text size centres the text in the inset rectangle.
        g.DrawString(progressText, fnt, Brushes.Black, New PointF(rect.Left + rect.Width / 2 - (textSize.Width / 2), rect.Top + rect.Height / 2 - (textSize.Height / 2)))
    End Sub
End Class
