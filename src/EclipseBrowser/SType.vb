' Four concrete SType value kinds are defined here: unknown, number, date and text. Compare
' returns the value itself when the relation holds and SType.Unknown when it does not, so a caller
' can tell a match from a miss by the kind of result it gets back. Each kind can parse itself from
' a string, render itself, write its value into an XML attribute, and order itself only against
' values of its own class. Conversions a kind cannot support, such as a date to a number, throw.
' SDate can hand comparisons it cannot do itself to a text copy of its original input.
Option Explicit On
Option Strict On

Imports System.Xml.Linq

''' <summary>
''' Value that never holds anything: parsing fails, IsValid is False, every comparison gives
''' SType.Unknown and both conversions throw.
''' </summary>
Friend Class SUnknown
    Inherits SType
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function ToString() As String
        Return ""
    End Function

    ''' <summary>
    ''' Stores nothing and reports failure, so parsing into an unknown value never succeeds.
    ''' </summary>
    Friend Overrides Function FromString(ByVal str As String) As Boolean
        Return False
    End Function

    Friend Overrides Function IsValid() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Any comparison whose left side is unknown is a miss, whatever the other operand or operator.
    ''' </summary>
    Friend Overrides Function Compare(ByRef otherValue As SType,
                                      ByVal comparison As SearchableItems.EComparisons) As SType
        Return SType.Unknown
    End Function

    Friend Overrides Function ToDouble() As Double
        Throw New System.Exception("ILLEGAL CAST TO DOUBLE FROM CLASS SUNKNOWN")
    End Function

    Friend Overrides Function ToDate() As Date
        Throw New System.Exception("ILLEGAL CAST TO DATE FROM CLASS SUNKNOWN")
    End Function

    ''' <summary>
    ''' Empty on purpose in effect: the element is left without any comparison attribute.
    ''' </summary>
    Friend Overrides Sub SetXMLAttribute(ByRef xe As System.Xml.Linq.XElement)

    End Sub

    ''' <summary>
    ''' Sorts after every known value, and equal to another unknown.
    ''' </summary>
    Protected Overrides Function CompareForIComparable(ByVal obj As Object) As Integer
        ' The other classes return -1 against a foreign type. For example, SDouble versus SUnknown
        ' gives -1 from the number's side and 1 from the unknown's side, which agree.
        Return If(TypeOf obj Is SUnknown, 0, 1)
    End Function
End Class

Friend Class SDouble
    Inherits SType

    ''' <summary>
    ''' Starts at 0 and changes only through the constructors or FromString.
    ''' </summary>
    Dim MyDouble As Double = 0
#Region " Arithmetic operators "
    Protected Overrides Function Plus(ByRef other As SType) As SType
        Return New SDouble(MyDouble + other.ToDouble)
    End Function
    Protected Overrides Function Minus(ByRef other As SType) As SType
        Return New SDouble(MyDouble - other.ToDouble)
    End Function
    Protected Overrides Function Mult(ByRef other As SType) As SType
        Return New SDouble(MyDouble * other.ToDouble)
    End Function
    ''' <summary>
    ''' Follows floating-point rules instead of throwing: 5 / 0 gives positive infinity and 0 / 0
    ''' gives NaN, which ToString then renders as an empty string.
    ''' </summary>
    Protected Overrides Function Div(ByRef other As SType) As SType
        Return New SDouble(MyDouble / other.ToDouble)
    End Function
#End Region

    Friend Overrides Function IsValid() As Boolean
        Return True
    End Function

    Public Sub New(ByVal value As Double)
        MyBase.New()
        MyDouble = value
    End Sub

    Public Sub New(ByRef value As SType)
        MyBase.New()
        MyDouble = value.ToDouble
    End Sub

    Friend Overrides Function ToDouble() As Double
        Return MyDouble
    End Function

    Friend Overrides Function Compare(ByRef otherValue As SType,
                                      ByVal comparison As SearchableItems.EComparisons) As SType
        If Not otherValue.IsValid Then
            Return SType.Unknown
        End If

        ' With 3 compared GreaterThan 2 the result is this SDouble (3), and with 2 the result is
        ' SType.Unknown. Text operators such as Contains reach Case Else and throw.
        Select Case comparison
            Case SearchableItems.EComparisons.Equal
                If MyDouble = otherValue.ToDouble Then
                    Return Me
                Else
                    Return SType.Unknown
                End If
            Case SearchableItems.EComparisons.GreaterThan
                If MyDouble > otherValue.ToDouble Then
                    Return Me
                Else
                    Return SType.Unknown
                End If
            Case SearchableItems.EComparisons.GreaterThanOrEqual
                If MyDouble >= otherValue.ToDouble Then
                    Return Me
                Else
                    Return SType.Unknown
                End If
            Case SearchableItems.EComparisons.LessThan
                If MyDouble < otherValue.ToDouble Then
                    Return Me
                Else
                    Return SType.Unknown
                End If
            Case SearchableItems.EComparisons.LessThanOrEqual
                If MyDouble <= otherValue.ToDouble Then
                    Return Me
                Else
                    Return SType.Unknown
                End If
            Case SearchableItems.EComparisons.NotEqual
                If MyDouble <> otherValue.ToDouble Then
                    Return Me
                Else
                    Return SType.Unknown
                End If
            Case Else
                Throw New System.Exception("ILLEGAL COMPARISON OPERATOR USED IN COMPARE() FUNCTION IN CLASS SDOUBLE")
        End Select
    End Function

    Friend Overrides Function ToDate() As Date
        Throw New System.Exception("CANNOT CAST DOUBLE TO DATE IN CLASS SDOUBLE")
    End Function


    Public Overrides Function ToString() As String
        ' NaN renders as empty text, matching how an unknown value renders.
        If Double.IsNaN(MyDouble) Then
            Return ""
        End If

        Return MyDouble.ToString()
    End Function

    ''' <summary>
    ''' Parses with the current culture. On failure TryParse also resets MyDouble to 0.
    ''' </summary>
    Friend Overrides Function FromString(ByVal str As String) As Boolean
        Return Double.TryParse(str, MyDouble)
    End Function

    Friend Overrides Sub SetXMLAttribute(ByRef xe As System.Xml.Linq.XElement)
        xe.@ComparisonNumber = MyDouble.ToString
    End Sub


    ''' <summary>
    ''' Two numbers compare numerically, and any other type sorts after this one.
    ''' </summary>
    Protected Overrides Function CompareForIComparable(ByVal obj As Object) As Integer
        If TypeOf obj Is SDouble Then
            Return MyDouble.CompareTo(CType(obj, SDouble).MyDouble)
        Else
            Return -1
        End If
    End Function
End Class

Friend Class SDate
    Inherits SType

    Dim MyDate As Date
    ''' <summary>
    ''' Optional text form of the value. It is consulted only for operators the date cases do not
    ''' handle.
    ''' </summary>
    Dim MyBackup As SString = Nothing


    Friend Sub New(ByVal value As Date)
        MyBase.New()
        MyDate = value
    End Sub

    Friend Sub New(ByVal value As Date,
                   ByVal Backup As String)
        MyBase.New()
        MyDate = value
        MyBackup = New SString(Backup)
    End Sub

    Friend Sub New(ByRef value As SType)
        MyBase.New()
        ' Conversion constructor. Text must parse as a date, while a number or unknown source
        ' throws.
        MyDate = value.ToDate
    End Sub

    Friend Overloads Overrides Function Compare(ByRef otherValue As SType,
                                                ByVal comparison As SearchableItems.EComparisons) As SType
        ' Only the calendar day is compared, with the time dropped, so 10:00 and 23:00 on the same
        ' day match OnDate. Unlike SDouble there is no IsValid check, so an unknown operand throws
        ' from ToDate.
        Select Case comparison
            Case SearchableItems.EComparisons.AfterDate
                If Date.Compare(MyDate.Date, otherValue.ToDate.Date) > 0 Then Return Me Else Return SType.Unknown
            Case SearchableItems.EComparisons.BeforeDate
                If Date.Compare(MyDate.Date, otherValue.ToDate.Date) < 0 Then Return Me Else Return SType.Unknown
            Case SearchableItems.EComparisons.NotOnDate
                If Date.Compare(MyDate.Date, otherValue.ToDate.Date) <> 0 Then Return Me Else Return SType.Unknown
            Case SearchableItems.EComparisons.OnDate
                If Date.Compare(MyDate.Date, otherValue.ToDate.Date) = 0 Then Return Me Else Return SType.Unknown

            Case Else
                ' Text operators such as Contains work only when the date was built with its
                ' original string. Without that string they throw.
                If MyBackup IsNot Nothing Then
                    Return MyBackup.Compare(otherValue, comparison)
                End If

                Throw New System.Exception("ILLEGAL COMPARISON OPERATOR USED IN COMPARE() FUNCTION IN CLASS SDATE")
        End Select
    End Function

    Friend Overrides Function IsValid() As Boolean
        Return True
    End Function

    Friend Overrides Function ToDate() As Date
        Return MyDate
    End Function

    Friend Overrides Function ToDouble() As Double
        Throw New System.Exception("CANNOT CAST DATE TO DOUBLE FROM CLASS SDATE")
    End Function

    Public Overrides Function ToString() As String
        ' Uses the current culture's short date pattern, whereas SetXMLAttribute writes the full
        ' default format including time.
        Return MyDate.ToString("d")
    End Function

    Friend Overrides Function FromString(ByVal str As String) As Boolean
        ' On failure TryParse sets MyDate to Date.MinValue. MyBackup is not refreshed by a new
        ' parse.
        Return Date.TryParse(str, MyDate)
    End Function

    Friend Overrides Sub SetXMLAttribute(ByRef xe As System.Xml.Linq.XElement)
        xe.@ComparisonDate = MyDate.ToString
    End Sub

    Protected Overrides Function CompareForIComparable(ByVal obj As Object) As Integer
        If TypeOf obj Is SDate Then
            Return (MyDate.CompareTo(CType(obj, SDate).MyDate))
        Else
            Return -1
        End If
    End Function
End Class

Friend Class SString
    Inherits SType

    Dim MyString As String

    Friend Sub New(ByVal value As String)
        MyBase.New()
        MyString = value
    End Sub

    Friend Sub New(ByRef value As SType)
        MyBase.new()
        MyString = value.ToString
    End Sub

    ''' <summary>
    ''' Matching ignores case by lowercasing both sides, and the other operand enters as its
    ''' ToString text. So "Run 3.5" Contains SDouble(3.5) matches. An unknown operand renders as "",
    ''' which every string begins with, ends with and contains.
    ''' </summary>
    Friend Overrides Function Compare(ByRef otherValue As SType,
                                      ByVal comparison As SearchableItems.EComparisons) As SType
        Select Case comparison
            Case SearchableItems.EComparisons.BeginsWith
                If MyString.ToLower.StartsWith(otherValue.ToString().ToLower) Then Return Me Else Return SType.Unknown
            Case SearchableItems.EComparisons.Contains
                If MyString.ToLower.Contains(otherValue.ToString().ToLower) Then Return Me Else Return SType.Unknown
            Case SearchableItems.EComparisons.EndsWith
                If MyString.ToLower.EndsWith(otherValue.ToString().ToLower) Then Return Me Else Return SType.Unknown
            Case SearchableItems.EComparisons.Equal
                If MyString.ToLower = otherValue.ToString().ToLower Then Return Me Else Return SType.Unknown
            Case SearchableItems.EComparisons.NotEqual
                If MyString.ToLower <> otherValue.ToString().ToLower Then Return Me Else Return SType.Unknown

            Case Else
                Throw New System.Exception("ILLEGAL COMPARISON OPERATOR USED IN COMPARE() FUNCTION IN CLASS SSTRING")
        End Select

    End Function

    Friend Overrides Function IsValid() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Parses on each call with the current culture and throws instead of returning a default date.
    ''' </summary>
    Friend Overrides Function ToDate() As Date
        Dim LocalDate As Date

        If Date.TryParse(MyString, LocalDate) Then
            Return LocalDate
        End If

        Throw New System.Exception("FAILED TO CAST STRING TO DATE: COULD NOT PARSE IN CLASS SSTRING")
    End Function

    ''' <summary>
    ''' Same on-demand parsing as ToDate. For example, "12.5" gives 12.5 in a culture whose decimal
    ''' separator is a period.
    ''' </summary>
    Friend Overrides Function ToDouble() As Double
        Dim LocalDouble As Double

        If Double.TryParse(MyString, LocalDouble) Then
            Return LocalDouble
        End If

        Throw New System.Exception("FAILED TO CAST STRING TO DOUBLE: COULD NOT PARSE IN CLASS SSTRING")
    End Function

    Public Overrides Function ToString() As String
        Return MyString
    End Function

    ''' <summary>
    ''' Any string, including Nothing, is accepted as is, so this parse always succeeds.
    ''' </summary>
    Friend Overrides Function FromString(ByVal str As String) As Boolean
        MyString = str
        Return True
    End Function

    Friend Overrides Sub SetXMLAttribute(ByRef xe As System.Xml.Linq.XElement)
        xe.@ComparisonString = MyString.ToString
    End Sub

    ''' <summary>
    ''' Ordering uses String.CompareTo, which is culture-sensitive and does not lowercase, unlike
    ''' the matching done in Compare.
    ''' </summary>
    Protected Overrides Function CompareForIComparable(ByVal obj As Object) As Integer
        If TypeOf obj Is SString Then
            Return MyString.CompareTo(CType(obj, SString).MyString)
        Else
            Return -1
        End If
    End Function
End Class
