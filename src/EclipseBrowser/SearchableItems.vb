' Holds the search vocabulary: enums for item types, comparisons, aggregates, date tokens and file
' types, with display-string tables that line up with them. It also maps an identifier from a
' search scheme to an element of SearchableItemsXML. GetXElementExFromString splits the identifier
' into a group ID, an item ID and an optional token location, then wraps the matched item in
' XElementEx. XElementEx reads NAME, TOKEN and COMP from the item, and falls back to the parent
' group for STEREOTYPE, FILETYPE and the prefix lists.
Imports GlobalUtilities
Imports System.Xml.Linq

Module SearchableItems


#Region " Structures "

#End Region
#Region " Enums "
    Friend Enum ESearchItemTypes
        Text
        Number
        DateTime
        TimeSeries
    End Enum
    Friend Enum EComparisons
        GreaterThan
        GreaterThanOrEqual
        LessThan
        LessThanOrEqual
        Equal
        NotEqual
        Contains
        BeginsWith
        EndsWith
        OnDate
        AfterDate
        BeforeDate
        NotOnDate
    End Enum
    Friend Enum EAvgMaxMin
        AVG
        MAX
        MIN
    End Enum
    Public Enum EDateTokens
        MODIFIEDTIME
        CREATIONTIME
        CREATIONDATEANDTIME
    End Enum

    Friend Enum EFileTypes
        ENF
        C3D
        MP
        UNKNOWN
    End Enum
#End Region
    ''' <summary>
    ''' Lines up position for position with the 13 EComparisons values, so index 6 (Contains) gives
    ''' "contains" and index 10 (AfterDate) gives "newer than".
    ''' </summary>
    Friend ComparisonStrings As String() = {">", ">=", "<", "<=", "=", "<>", "contains", "begins with", "ends with", "from date", "newer than", "older than", "not from date"}
    Friend NumberComparisons() As EComparisons = {EComparisons.Equal, EComparisons.NotEqual, EComparisons.GreaterThan, EComparisons.GreaterThanOrEqual, EComparisons.LessThan, EComparisons.LessThanOrEqual}
    Friend StringComparisons() As EComparisons = {EComparisons.Equal, EComparisons.NotEqual, EComparisons.Contains, EComparisons.BeginsWith, EComparisons.EndsWith}
    Friend DateComparisons() As EComparisons = {EComparisons.OnDate, EComparisons.AfterDate, EComparisons.BeforeDate, EComparisons.NotOnDate}
    ''' <summary>
    ''' Same order as EAvgMaxMin: AVG is "Avg", MAX is "Max" and MIN is "Min".
    ''' </summary>
    Friend AvgMaxMinStrings As String() = {"Avg", "Max", "Min"}
    Friend EventNames As String() = {"Left Foot Contact", "Left Foot Off", "Left General", "Right Foot Contact", "Right Foot Off", "Right General", "General Foot Contact", "General Foot Off", "General General"}


    ''' <summary>
    ''' Takes TYPE from the element, else from its parent, else defaults to Text. Enum.Parse throws
    ''' when the value is not an ESearchItemTypes name.
    ''' </summary>
    Friend Function GetSearchItemType(ByRef xe As XElement) As ESearchItemTypes
        Dim s As String = xe.@TYPE
        If String.IsNullOrEmpty(s) Then
            s = xe.Parent.@TYPE
            If String.IsNullOrEmpty(s) Then
                Return ESearchItemTypes.Text
            End If
        End If
        Return [Enum].Parse(GetType(ESearchItemTypes), s)
    End Function
    ''' <summary>
    ''' IDs match by prefix, and the first group and child that fit win. For example, group "A",
    ''' child "B" and s "ABL" give rest "BL" and token location "L". A group that matches with no
    ''' fitting child lets the search continue with later groups.
    ''' </summary>
    Friend Function GetXElementExFromString(ByVal s As String) As XElementEx
        If String.IsNullOrEmpty(s) Then Return Nothing
        For Each xe As XElement In SearchableItemsXML.Elements
            If s.StartsWith(xe.@ID) Then
                ' The rest after the group ID; s stays whole for the groups tried later.
                Dim rest As String = s.Substring(xe.@ID.Length)
                For Each xe2 As XElement In xe.Elements
                    If rest.StartsWith(xe2.@ID) Then

                        ' Any characters left after the item ID are passed on as the token
                        ' location.
                        If rest.Length > xe2.@ID.Length Then 'its a token location first
                            Dim tString As String = rest.Substring(xe2.@ID.Length)
                            Return New XElementEx(xe2, tString)
                        Else
                            Return New XElementEx(xe2) 'its a top level item
                        End If
                    End If

                Next
            End If
        Next
        Throw New Exception("Unknown identifier """ & s & """ found in search scheme")
    End Function
    ''' <summary>
    ''' Pairs an item element with a display prefix and a token prefix, both empty unless a token
    ''' location was given.
    ''' </summary>
    Friend Class XElementEx
        Friend MyXE As XElement
        Friend MyPrefix As String = ""
        Friend MyTokenPrefix As String = ""

        Sub New(ByRef xe As XElement)
            MyXE = xe
        End Sub
        ''' <summary>
        ''' Finds the token location in the slash-separated TOKENPREFIX list and takes PREFIX at the
        ''' same index. For example, "L/R" and "Left /Right " with "R" give index 1 and prefix
        ''' "Right ". With no match, MyPrefix stays empty but MyTokenPrefix keeps the passed value.
        ''' </summary>
        Sub New(ByRef xe As XElement, ByRef tokenPrefix As String)
            MyXE = xe
            MyTokenPrefix = tokenPrefix
            If Not String.IsNullOrEmpty(MyTokenPrefix) Then
                Dim tok As String = Utils.GetString(xe.@TOKENPREFIX, xe.Parent.@TOKENPREFIX)
                Dim pre As String = Utils.GetString(xe.@PREFIX, xe.Parent.@PREFIX)
                If Not String.IsNullOrEmpty(pre) AndAlso Not String.IsNullOrEmpty(tok) Then
                    Dim i As Integer = Array.IndexOf(tok.Split("/"), tokenPrefix)
                    If i >= 0 Then
                        MyTokenPrefix = tokenPrefix
                        MyPrefix = pre.Split("/")(i)
                    End If
                End If
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return MyPrefix & MyXE.@NAME
        End Function

        Public Function GetVariable() As String
            Return MyTokenPrefix & MyXE.@TOKEN
        End Function
        Public Function GetComponent() As Integer
            Return Utils.GetInteger(MyXE.@COMP, 0)
        End Function

        ''' <summary>
        ''' An attribute on the element wins even when empty. Only a missing one falls back to the
        ''' parent, then to "".
        ''' </summary>
        Public Function GetStereoType() As String
            If MyXE.@STEREOTYPE IsNot Nothing Then

                Return MyXE.@STEREOTYPE
            End If
            Return Utils.GetString(MyXE.Parent.@STEREOTYPE, "")
        End Function

        Public Function GetFiletype() As EFileTypes
            Dim e As EFileTypes = Utils.GetEnum(MyXE.@FILETYPE, GetType(EFileTypes), EFileTypes.UNKNOWN)
            ' UNKNOWN covers both a missing and an unparsable value, and either sends the lookup
            ' to the parent group.
            If e = EFileTypes.UNKNOWN Then
                e = Utils.GetEnum(MyXE.Parent.@FILETYPE, GetType(EFileTypes), EFileTypes.UNKNOWN)
            End If
            Return e
        End Function
        ''' <summary>
        ''' Two wrappers are equal when they hold the same element instance with the same display
        ''' prefix; the token prefix is not compared. A bare XElement matches only by identity, and
        ''' any other object reaches the end of the function and gets False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As System.Object) As Boolean
            If TypeOf obj Is XElementEx Then
                If Not CType(obj, XElementEx).MyXE Is MyXE OrElse CType(obj, XElementEx).MyPrefix <> MyPrefix Then
                    Return False
                End If
                Return True
            ElseIf TypeOf obj Is XElement Then
                Return CType(obj, XElement) Is MyXE
            End If
        End Function
    End Class
End Module
