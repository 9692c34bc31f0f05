Imports System.Xml.Linq
Imports System.Globalization
Imports System.Windows.Media.Media3D

''' <summary> Simple super class for all elements in a .vsk file. </summary>
''' <remarks>
''' Provides a name and colour for all elements and defines some usefull shared methods.
''' </remarks>
Public Class VSKElement
    ''' <summary> Retrieves a Point3D from a string of three space separated values. </summary>
    ''' <param name="s"> The string to read from </param>
    ''' <returns> A Point3D </returns>
    Protected Shared Function GetPosition(ByVal s As String) As Point3D
        ' Any failure, including a Nothing string, falls through to return the origin.
        Try
            Dim v = s.Split(New Char() {" "c})
            ' Split on single spaces: doubled or leading spaces give extra empty fields, so the
            ' count check fails. Example: "1.5 -2 0" gives (1.5, -2, 0).
            If v.Length = 3 Then
                Dim x, y, z As Double
                ' Invariant culture, so the decimal separator is always a point whatever the
                ' machine locale.
                If Double.TryParse(v(0), NumberStyles.Float, NumberFormatInfo.InvariantInfo, x) AndAlso _
                   Double.TryParse(v(1), NumberStyles.Float, NumberFormatInfo.InvariantInfo, y) AndAlso _
                   Double.TryParse(v(2), NumberStyles.Float, NumberFormatInfo.InvariantInfo, z) Then
                   Return New Point3D(x, y, z)
                End If
            End If
        Catch ex As System.Exception
        End Try
        ' (0,0,0) is also the unreadable result, so callers cannot tell it from a real origin.
        Return New Point3D()
    End Function

    ''' <summary> Resolves a list of VSKParameters from a parameter string. </summary>
    ''' <param name="s"> A parameter string </param>
    ''' <param name="parameterList"> A list containing VSKParameter objects </param>
    ''' <returns> A double precision array containing the resolved parameters </returns>
    Protected Shared Function ResolveParameterString(ByVal s As String, ByRef parameterList As List(Of VSKParameter)) As Double()
        ' Each space-separated token resolves to one value, in order. Any exception, such as an
        ' empty token from doubled spaces or an unknown non-numeric name, makes the whole call
        ' return an empty array rather than a partial one.
        Try
            Dim tokens As New List(Of String)
            Dim i As Integer = 0
            Dim token As String = ""
            Dim bInQuotes As Boolean = False
            Do While (i < s.Length)
                ' Single quotes toggle a quoted region where spaces stay inside the token; the
                ' quote characters themselves are dropped, so "'a b' c" gives "a b" and "c".
                If s.Chars(i) = "'"c Then
                    bInQuotes = Not bInQuotes
                ElseIf s.Chars(i) = " "c AndAlso Not bInQuotes Then
                    tokens.Add(token)
                    token = ""
                Else
                    token &= s.Chars(i)
                End If
                i = i + 1
            Loop
            ' A trailing space adds no empty final token.
            If token.Length > 0 Then tokens.Add(token)

            Dim dblParameterValues(0 To tokens.Count - 1) As Double
            For iPar As Integer = 0 To tokens.Count - 1
                token = tokens(iPar)
                Dim nExpressionType As Integer = -1
                Dim pExpression As String = ""

                ' The search starts at index 1 so a leading minus is read as negation, not
                ' subtraction. Only the first operator splits the token; the rest stays in the
                ' operand.
                Dim pos As Integer = token.IndexOfAny(New Char() {"+"c, "-"c, "*"c, "/"c}, 1)
                If pos >= 0 Then
                    nExpressionType = Array.IndexOf(New Char() {"+"c, "-"c, "*"c, "/"c}, token.Chars(pos))
                    pExpression = token.Substring(pos + 1)
                    token = token.Substring(0, pos)
                    pExpression = pExpression.Trim
                    token = token.Trim
                End If

                ' The lookup uses the name without its leading minus; on duplicate names the first
                ' match wins.
                Dim myParameter = parameterList.Find(Function(item As VSKParameter) item.Name = If(token.Chars(0) = "-"c, token.Substring(1), token))
                If myParameter IsNot Nothing Then
                    dblParameterValues(iPar) = myParameter.Value
                    If token.Chars(0) = "-"c Then
                        dblParameterValues(iPar) = -dblParameterValues(iPar)
                    End If
                Else
                    ' With no matching parameter, the token before the operator is parsed as an
                    ' invariant-culture number.
                    dblParameterValues(iPar) = Double.Parse(token, NumberFormatInfo.InvariantInfo)
                End If

                Dim dblExpParam As Double = 0.0
                ' The operand is read with the invariant culture too; an empty or unparsable one
                ' leaves the value unchanged. Example: with parameter L = 10, "-L/2" gives
                ' -10 / 2 = -5.
                If Double.TryParse(pExpression, NumberStyles.Float, NumberFormatInfo.InvariantInfo, dblExpParam) Then
                    Select Case nExpressionType
                        Case 0
                            dblParameterValues(iPar) += dblExpParam
                        Case 1
                            dblParameterValues(iPar) -= dblExpParam
                        Case 2
                            dblParameterValues(iPar) *= dblExpParam
                        Case 3
                            ' Division by zero gives infinity or NaN, not an exception.
                            dblParameterValues(iPar) /= dblExpParam
                    End Select
                End If
            Next

            Return dblParameterValues
        Catch ex As System.Exception
        End Try
        Return New Double() {}
    End Function


    Protected MyName As String
    ''' <summary> Retrieves the 'name' attribute for an element in the xml file. </summary>
    ReadOnly Property Name() As String
        Get
            Return MyName
        End Get
    End Property

    Protected MyRGB() As Byte
    ''' <summary> Retrieves the 'r' component from the 'rgb' attribute in the xml file. </summary>
    ReadOnly Property R() As Byte
        Get
            Return MyRGB(0)
        End Get
    End Property
    ''' <summary> Retrieves the 'g' component from the 'rgb' attribute in the xml file. </summary>
    ReadOnly Property G() As Byte
        Get
            Return MyRGB(1)
        End Get
    End Property
    ''' <summary> Retrieves the 'b' component from the 'rgb' attribute in the xml file. </summary>
    ReadOnly Property B() As Byte
        Get
            Return MyRGB(2)
        End Get
    End Property
    ''' <summary> Retrieves the an array containing 'r', 'g' and 'b' component from the 'rgb' attribute in the xml file. </summary>
    ReadOnly Property RGB() As Byte()
        Get
            Return MyRGB
        End Get
    End Property
    ''' <summary> Returns a string containing the colour components in the form of "r g b". </summary>
    ReadOnly Property ColourString() As String
        Get
            Return MyRGB(0).ToString() & " " & MyRGB(1).ToString() & " " & MyRGB(2).ToString
        End Get
    End Property

    ''' <summary> Creates a new instance of a VSKElement, from an XElement. </summary>
    ''' <param name="xe"></param>
    Public Sub New(ByRef xe As XElement)
        Dim xmlNs As XNamespace = XNamespace.Get("")
        Dim xAttributeName_Name = xmlNs.GetName("NAME")
        Dim xAttributeName_RGB = xmlNs.GetName("RGB")
        Dim xAttributeName_RGB_1 = xmlNs.GetName("RGB1")
        Dim xAttributeName_RGB_2 = xmlNs.GetName("RGB2")

        ' Allocated before the Try so R, G and B never index a missing array; unparsed components
        ' stay 0.
        ReDim MyRGB(0 To 2)
        Try
            ' Attribute names are upper case and matched exactly; a missing NAME gives "".
            MyName = If(CType(xe.Attribute(xAttributeName_Name), String), "")

            ' White when none of RGB, RGB1 or RGB2 is present; they are tried in that order.
            Dim rgbString As String = "255 255 255"
            If CType(xe.Attribute(xAttributeName_RGB), String) IsNot Nothing Then
                rgbString = CType(xe.Attribute(xAttributeName_RGB), String)
            ElseIf CType(xe.Attribute(xAttributeName_RGB_1), String) IsNot Nothing Then
                rgbString = CType(xe.Attribute(xAttributeName_RGB_1), String)
            ElseIf CType(xe.Attribute(xAttributeName_RGB_2), String) IsNot Nothing Then
                rgbString = CType(xe.Attribute(xAttributeName_RGB_2), String)
            End If

            Dim colours() As String = rgbString.Split(New Char() {" "c})
            ' Anything other than three fields leaves black. A value above 255 makes Byte.Parse
            ' throw, keeping only the components read before it.
            If colours.Length = 3 Then
                MyRGB(0) = Byte.Parse(colours(0))
                MyRGB(1) = Byte.Parse(colours(1))
                MyRGB(2) = Byte.Parse(colours(2))
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    Public Overrides Function ToString() As String
        Return MyName
    End Function
End Class
