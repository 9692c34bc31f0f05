' Defines search criteria that are chained into linked lists through MyNextSchemeEntry, each
' comparing one variable of an EclipseItem against a typed value held as an SType. Search walks a
' chain and evaluates either the tail or the current entry first, depending on where each entry's
' stereotype falls in Globals.SearchOrder, and joins the results with the AND/OR flag stored on
' the following entry. Each concrete entry kind supplies its own DoSearch and XML element name.
' Entries save themselves to XML with the next entry nested as a child, and
' CreateSchemeEntryFromXML rebuilds them by element name. TimeSeriesSearchResult aggregates
' time-series samples in two levels, and SType is the typed value used for comparisons.
Imports System.Xml.Linq
Imports EclipseBrowser.SearchableItems
Imports C3DLibrary
Imports GlobalUtilities

#Region "SearchSchemeEntry class"

''' <summary>
''' Base node of a criteria chain; a chain is reached through its head entry, and every later entry
''' hangs off the one before it.
''' </summary>
Friend MustInherit Class SearchSchemeEntry

    Friend MustOverride Function SaveXML() As XElement
    Friend MustOverride Function GetHTML(ByVal format As Globals.ESearchItemFormat) As String
    ''' <summary>
    ''' These names are written by the subclasses' SaveXML and matched again in
    ''' CreateSchemeEntryFromXML, so both places depend on them staying the same.
    ''' </summary>
    Protected Shared TextEntryName As String = "TextEntry"
    Protected Shared NumberEntryName As String = "NumberEntry"
    Protected Shared DateTimeEntryName As String = "DateTimeEntry"
    Protected Shared TimeSeriesEntryName As String = "TimeSeriesEntry"
    ''' <summary>
    ''' Describes how this entry joins the entry before it. Search and GetFullString read it from
    ''' MyNextSchemeEntry, so a head entry's own flag is never used when the chain is evaluated.
    ''' </summary>
    Friend MyLogicalOperatorIsAnd As Boolean = True
    ''' <summary>
    ''' Most members dereference this without a null check, so every constructed entry needs a valid
    ''' reference.
    ''' </summary>
    Friend MyXERef As SearchableItems.XElementEx = Nothing
    Friend MyNextSchemeEntry As SearchSchemeEntry = Nothing
    Protected MySearchObject As SearchBase = Nothing
    ''' <summary>
    ''' A fresh ID is taken for each instance and is emitted as the link target in GetValueHTML.
    ''' </summary>
    Protected MyID As Integer = Globals.GetNextID()
    Protected MyIsSelected As Boolean = False
    Protected MyComparisonOperator As EComparisons = EComparisons.Equal
    Protected MyComparisonItem As SType = SType.Unknown

    Public ReadOnly Property ID() As Integer
        Get
            Return MyID
        End Get
    End Property

    Public Property ComparisonOperator() As EComparisons
        Get
            Return MyComparisonOperator
        End Get
        Set(ByVal value As EComparisons)
            ' Negative values are ignored, which leaves the previous operator (Equal by default)
            ' in place.
            If value >= 0 Then MyComparisonOperator = value
        End Set
    End Property

    Public ReadOnly Property ComparisonItem() As SType
        Get
            Return MyComparisonItem
        End Get
    End Property

    ''' <summary>
    ''' The value's type is inferred from the text by SType.CreateType, so "5" becomes a number and
    ''' an empty string becomes Unknown.
    ''' </summary>
    Public Sub SetComparisonItem(ByVal value As String)
        MyComparisonItem = SType.CreateType(value)
    End Sub

    ''' <summary>
    ''' Returns the largest SearchOrder index among this entry and every entry after it, found by
    ''' recursing to the end of the chain. For example, own index 1 and next index 3 gives 3. A
    ''' stereotype missing from SearchOrder counts as -1.
    ''' </summary>
    Friend Function GetSearchOrder() As Integer
        Dim MyPos As Integer = Array.IndexOf(Globals.SearchOrder, MyXERef.GetStereoType())
        If MyNextSchemeEntry IsNot Nothing Then
            Dim Pos As Integer = MyNextSchemeEntry.GetSearchOrder()
            If Pos > MyPos Then Return Pos
        End If
        Return MyPos
    End Function

    ''' <summary>
    ''' Gets or Sets... if this SearchSchemeEntry is Selected by the User
    ''' </summary>
    Friend Property Selected() As Boolean
        Get
            Return MyIsSelected
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' Clearing each entry through the property with False does not recurse into this
                ' branch, so the loop simply walks every chain of the current scheme.
                For Each head As SearchSchemeEntry In Globals.AsmCurrentSearchScheme.MySearchSchemeEntries
                    Dim Nse As SearchSchemeEntry = head
                    Do While Nse IsNot Nothing
                        Nse.Selected = False
                        Nse = Nse.MyNextSchemeEntry
                    Loop
                Next
            End If
            ' Because all entries are cleared first, at most one entry in the current scheme stays
            ' selected.
            MyIsSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the List with the variables defined in MyXERef. The string passed will not start with a $. $Ja#1 would be the string for a Jump with Angle and component 1
    ''' </summary>
    Friend Sub GetVariableList(ByRef list As List(Of String))
        ' The tail is listed before this entry only when its combined order is lower than this
        ' chain's order, which uses the same rule as Search. Any exception is swallowed, and the
        ' list keeps whatever was added before the failure.
        Try
            If MyNextSchemeEntry IsNot Nothing Then
                If MyNextSchemeEntry.GetSearchOrder() < GetSearchOrder() Then MyNextSchemeEntry.GetVariableList(list)
            End If
            list.Add(MyXERef.ToString())
            If MyNextSchemeEntry IsNot Nothing Then
                If MyNextSchemeEntry.GetSearchOrder() >= GetSearchOrder() Then MyNextSchemeEntry.GetVariableList(list)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same ordering rule as GetVariableList: if the tail's order is lower, the tail is
    ''' evaluated first. An AND link skips the second evaluation when the first returns False. For
    ''' example, entry A with index 2 followed by B with index 0 and AND means B runs first, and A
    ''' never runs if B fails.
    ''' </summary>
    Friend Function Search(ByRef item As EclipseItem, ByRef sessionItems() As EclipseItem) As Boolean
        If MyNextSchemeEntry IsNot Nothing Then
            If MyNextSchemeEntry.GetSearchOrder() < GetSearchOrder() Then
                Dim Res As Boolean = MyNextSchemeEntry.Search(item, sessionItems)
                If MyNextSchemeEntry.MyLogicalOperatorIsAnd Then
                    If Res Then
                        Return PrepareSearch(item, sessionItems)
                    End If
                    Return False
                End If
                ' Or rather than OrElse forces PrepareSearch to run even when Res is already True,
                ' so its result is still recorded on the item.
                Res = Res Or PrepareSearch(item, sessionItems)
                Return Res
            End If
            Dim Res2 As Boolean = PrepareSearch(item, sessionItems)
            If MyNextSchemeEntry.MyLogicalOperatorIsAnd Then
                If Res2 Then
                    Return MyNextSchemeEntry.Search(item, sessionItems)
                End If
                Return False
            End If
            ' The same non-short-circuit Or lets the tail record its results regardless of this
            ' entry's outcome.
            Res2 = Res2 Or MyNextSchemeEntry.Search(item, sessionItems)
            Return Res2
        End If
        Return PrepareSearch(item, sessionItems)
    End Function

    ''' <summary>
    ''' Moves from the item up to the ancestor whose node type matches this entry's stereotype, runs
    ''' DoSearch there, and records a valid result on the original item.
    ''' </summary>
    Private Function PrepareSearch(ByRef item As EclipseItem, ByRef sessionItems() As EclipseItem) As Boolean
        Dim Res As SType
        Dim StereoType As String = MyXERef.GetStereoType()
        Dim testedItem As EclipseItem = item
        ' A trial tested against a subject criterion is first given a new parent: the subject
        ' whose SubjectName position is found in sessionItems, but only if that element really is
        ' a subject node.
        If item.NodeType = Globals.ENodeTypes.ETrial AndAlso StereoType = Globals.StereoTypeStrings(Globals.ENodeTypes.ESubject) AndAlso sessionItems IsNot Nothing Then
            Dim subjectIndex As Integer = Array.IndexOf(sessionItems, item.SubjectName)
            If subjectIndex >= 0 AndAlso sessionItems(subjectIndex).NodeType = Globals.ENodeTypes.ESubject Then item.AssignNewParent(sessionItems(subjectIndex))
        End If
        ' An empty or "ALL" stereotype tests the item itself. Otherwise the loop climbs parents
        ' until the node type's stereotype string matches, and reaching the root without a match
        ' fails the entry.
        If Not String.IsNullOrEmpty(StereoType) AndAlso StereoType <> "ALL" Then
            Do Until StereoType = Globals.StereoTypeStrings(testedItem.NodeType)
                testedItem = testedItem.Parent
                If testedItem Is Nothing Then Return False
            Loop
        End If
        If Not MySearchObject.Exists(testedItem) Then Return False
        ' The flag is set on the tested node and is True only for "ALL" criteria.
        testedItem.SearchAlsoParentENFFiles = StereoType = "ALL"
        Res = DoSearch(testedItem)
        If Res.IsValid() Then
            ' The result is stored on the original item under the variable text, even when it came
            ' from an ancestor.
            item.AddResult(MyXERef.ToString, Res)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unknown element names yield Nothing. The caller of the XML constructor stores that as "no
    ''' next entry".
    ''' </summary>
    Friend Shared Function CreateSchemeEntryFromXML(ByRef xe As XElement) As SearchSchemeEntry
        Select Case xe.Name.LocalName
            Case TextEntryName
                Return New SearchSchemeTextEntry(xe)
            Case NumberEntryName
                Return New SearchSchemeNumberEntry(xe)
            Case DateTimeEntryName
                Return New SearchSchemeDateTimeEntry(xe)
            Case TimeSeriesEntryName
                Return New SearchSchemeTimeSeriesEntry(xe)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Assigning through ComparisonOperator applies the ignore-negative rule. MyXERef is set before
    ''' InstantiateSearchClass receives this entry.
    ''' </summary>
    Protected Sub New(ByRef XERef As XElementEx, ByRef item As SType, ByVal comp As EComparisons)
        MyXERef = XERef
        ComparisonOperator = comp
        MyComparisonItem = item
        MySearchObject = SearchBase.InstantiateSearchClass(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds an entry from XML and recurses through the first child node to rebuild the rest of
    ''' the chain, so a chain of n entries is nested n levels deep.
    ''' </summary>
    Protected Sub New(ByRef xe As XElement)
        MyXERef = SearchableItems.GetXElementExFromString(xe.@ID)
        MySearchObject = SearchBase.InstantiateSearchClass(Me)
        ' Equal is passed to GetEnum as the fallback for this attribute.
        Me.ComparisonOperator = CType(GlobalUtilities.Utils.GetEnum(xe.@ComparisonOperator, GetType(EComparisons), EComparisons.Equal), EComparisons)
        MyComparisonItem = SType.GetTypeFromXML(xe)
        ' A missing AndOperator attribute falls back to True, that is, AND.
        MyLogicalOperatorIsAnd = GlobalUtilities.Utils.GetBoolean(xe.@AndOperator, True)
        If xe.Nodes().Count() > 0 Then
            MyNextSchemeEntry = SearchSchemeEntry.CreateSchemeEntryFromXML(CType(xe.Nodes()(0), XElement))
        End If
    End Sub

    Friend Function GetAndOrString() As String
        Return If(MyLogicalOperatorIsAnd, "AND", "OR")
    End Function
    ''' <summary>
    ''' Returns the first event, if applicable or NONE, if not applicabe
    ''' </summary>
    Friend Overridable ReadOnly Property FirstEvent() As EC3DValnebexEventTypes
        Get
            Return EC3DValnebexEventTypes.NONE
        End Get
    End Property
    ''' <summary>
    ''' Returns the second event, if applicable or NONE, if not applicabe
    ''' </summary>
    Friend Overridable ReadOnly Property SecondEvent() As EC3DValnebexEventTypes
        Get
            Return EC3DValnebexEventTypes.NONE
        End Get
    End Property
    ''' <summary>
    ''' Returns the first average function or MAX if not applicable
    ''' </summary>
    Friend Overridable ReadOnly Property FirstFunction() As EAvgMaxMin
        Get
            Return EAvgMaxMin.MAX
        End Get
    End Property
    ''' <summary>
    ''' Returns the second average function or MAX if not applicable
    ''' </summary>
    Friend Overridable ReadOnly Property SecondFunction() As EAvgMaxMin
        Get
            Return EAvgMaxMin.MAX
        End Get
    End Property

    Friend ReadOnly Property Variable() As String
        Get
            Return MyXERef.GetVariable()
        End Get
    End Property

    Friend ReadOnly Property Component() As Integer
        Get
            Return MyXERef.GetComponent()
        End Get
    End Property

    Protected MustOverride Function DoSearch(ByRef item As EclipseItem) As SType

    ''' <summary>
    ''' The ID attribute joins the parent element's ID, the referenced element's ID and the token
    ''' prefix. The XML constructor reads that same string back through GetXElementExFromString. The
    ''' next entry is saved as a child element, which mirrors how the constructor reads it.
    ''' </summary>
    Protected Overridable Sub AddXMLAttributes(ByRef xe As XElement)
        xe.@ID = MyXERef.MyXE.Parent.@ID & MyXERef.MyXE.@ID & MyXERef.MyTokenPrefix
        xe.@AndOperator = MyLogicalOperatorIsAnd.ToString()
        xe.@ComparisonOperator = ComparisonOperator.ToString()
        MyComparisonItem.SetXMLAttribute(xe)
        If MyNextSchemeEntry IsNot Nothing Then
            xe.Add(MyNextSchemeEntry.SaveXML())
        End If
    End Sub

    ''' <summary>
    ''' Produces text such as "A = 1 AND B &gt; 2", placing each link's operator, taken from the
    ''' following entry, between the two entries.
    ''' </summary>
    Public Function GetFullString() As String
        If MyNextSchemeEntry IsNot Nothing Then
            Return Me.ToString() & " " & MyNextSchemeEntry.GetAndOrString() & " " & MyNextSchemeEntry.GetFullString()
        End If
        Return Me.ToString()
    End Function

    ''' <summary>
    ''' In ValueLink format the value is wrapped in an anchor whose href is this entry's ID.
    ''' </summary>
    Protected Function GetValueHTML(ByVal format As Globals.ESearchItemFormat) As String
        If format = Globals.ESearchItemFormat.ValueLink Then
            Return "<a href=""" & MyID.ToString() & """><span style='color:black;font-weight:bold;font-size:16'>" & MyComparisonItem.ToString() & "</span></a>"
        Else
            Return "<span style='color:black;font-weight:bold;font-size:16'>" & MyComparisonItem.ToString() & "</span>"
        End If
    End Function

    Public Overrides Function ToString() As String
        Return MyXERef.ToString() & " " & SearchableItems.ComparisonStrings(ComparisonOperator) & " " & MyComparisonItem.ToString()
    End Function
End Class
#End Region

#Region "SearchSchemeTextEntry class"
''' <summary>
''' Text criterion that can only be built from XML. A new CalcVariable is created on every DoSearch
''' call.
''' </summary>
Friend Class SearchSchemeTextEntry : Inherits SearchSchemeEntry

    Friend Sub New(ByRef xe As XElement)
        MyBase.New(xe)
    End Sub

    Friend Overrides Function GetHTML(ByVal format As Globals.ESearchItemFormat) As String
        Return "<span style='color:blue;font-size:16'>" & MyXERef.ToString() & " " & SearchableItems.ComparisonStrings(ComparisonOperator) & "</span> " & GetValueHTML(format)
    End Function

    Friend Overrides Function SaveXML() As XElement
        Dim xe As New XElement(TextEntryName)
        AddXMLAttributes(xe)
        Return xe
    End Function

    Protected Overrides Function DoSearch(ByRef item As EclipseItem) As SType
        Dim calcVar As New CalcVariable(MySearchObject, Variable)
        Return calcVar.Calc(item).Compare(MyComparisonItem, ComparisonOperator)
    End Function
End Class
#End Region

#Region "SearchSchemeNumberEntry class"
''' <summary>
''' Numeric criterion. MyCalc is decoded from Variable on the first DoSearch and reused for every
''' later item.
''' </summary>
Friend Class SearchSchemeNumberEntry : Inherits SearchSchemeEntry
    Private MyCalc As CalcBase = Nothing
    Friend Sub New(ByRef XERef As XElementEx, ByVal ComparisonOperator As EComparisons, ByRef number As SType)
        MyBase.New(XERef, number, ComparisonOperator)
    End Sub

    Friend Sub New(ByRef xe As XElement)
        MyBase.New(xe)
    End Sub

    Friend Overrides Function GetHTML(ByVal format As Globals.ESearchItemFormat) As String
        Return "<span style='color:blue;font-size:16'>" & MyXERef.ToString() & " " & SearchableItems.ComparisonStrings(ComparisonOperator) & "</span> " & GetValueHTML(format)
    End Function

    Friend Overrides Function SaveXML() As XElement
        Dim xe As New XElement(NumberEntryName)
        AddXMLAttributes(xe)
        Return xe
    End Function

    Protected Overrides Function DoSearch(ByRef item As EclipseItem) As SType
        If MyCalc Is Nothing Then MyCalc = CalcBase.DecodeVariable(MySearchObject, Variable)
        Return MyCalc.Calc(item).Compare(MyComparisonItem, ComparisonOperator)
    End Function
End Class
#End Region

#Region "SearchSchemeDateTimeEntry class"
''' <summary>
''' Date/time criterion. The variable text selects which date to read, and MODIFIEDTIME is the
''' fallback when the text does not parse.
''' </summary>
Friend Class SearchSchemeDateTimeEntry : Inherits SearchSchemeEntry
    Private MyDateToken As EDateTokens
    Friend Sub New(ByRef xe As XElement)
        MyBase.New(xe)
        MyDateToken = CType(Utils.GetEnum(Variable, GetType(EDateTokens), EDateTokens.MODIFIEDTIME), EDateTokens)
    End Sub

    Friend Overrides Function GetHTML(ByVal format As Globals.ESearchItemFormat) As String
        Return "<span style='color:blue;font-size:16'>" & MyXERef.ToString() & " " & SearchableItems.ComparisonStrings(ComparisonOperator) & "</span> " & GetValueHTML(format)
    End Function

    Friend Overrides Function SaveXML() As XElement
        Dim xe As New XElement(DateTimeEntryName)
        AddXMLAttributes(xe)
        Return xe
    End Function

    Protected Overrides Function DoSearch(ByRef item As EclipseItem) As SType
        ' A token other than the three listed leaves Unknown, which is then compared as is.
        Dim val As SType = SType.Unknown
        Select Case MyDateToken
            Case EDateTokens.CREATIONDATEANDTIME
                val = MySearchObject.GetParameter(item, "", EDateTokens.CREATIONDATEANDTIME.ToString(), False)
            Case EDateTokens.CREATIONTIME
                val = MySearchObject.GetCreationDate(item)
            Case EDateTokens.MODIFIEDTIME
                val = MySearchObject.GetLastModifiedDate(item)
        End Select
        Return val.Compare(MyComparisonItem, ComparisonOperator)
    End Function
End Class
#End Region

#Region "SearchSchemeTimeSeriesEntry class"
''' <summary>
''' Time-series criterion that reuses the numeric entry's constructors but overrides DoSearch, so
''' the inherited MyCalc is never used here.
''' </summary>
Friend Class SearchSchemeTimeSeriesEntry : Inherits SearchSchemeNumberEntry
    Private MyStartEvent As EC3DValnebexEventTypes = EC3DValnebexEventTypes.NONE
    Private MyEndEvent As EC3DValnebexEventTypes = EC3DValnebexEventTypes.NONE
    Private MyFunc1 As EAvgMaxMin = EAvgMaxMin.MAX
    Private MyFunc2 As EAvgMaxMin = EAvgMaxMin.MAX
    Friend Sub New(ByRef XERef As XElementEx, ByVal ComparisonOperator As EComparisons, ByRef number As SType, _
                                ByVal StartEvent As EC3DValnebexEventTypes, ByVal EndEvent As EC3DValnebexEventTypes, _
                                ByVal func1 As EAvgMaxMin, ByVal func2 As EAvgMaxMin)
        MyBase.New(XERef, ComparisonOperator, number)
        ' In this constructor, negative arguments fall back to NONE for events and AVG for
        ' functions. The field initialisers and the XML constructor use MAX instead.
        If StartEvent < 0 Then StartEvent = EC3DValnebexEventTypes.NONE
        If EndEvent < 0 Then EndEvent = EC3DValnebexEventTypes.NONE
        If func1 < 0 Then func1 = EAvgMaxMin.AVG
        If func2 < 0 Then func2 = EAvgMaxMin.AVG
        MyStartEvent = StartEvent
        MyEndEvent = EndEvent
        MyFunc1 = func1
        MyFunc2 = func2
    End Sub

    Friend Sub New(ByRef xe As XElement)
        MyBase.New(xe)
        MyStartEvent = CType(Utils.GetEnum(xe.@StartEvent, GetType(EC3DValnebexEventTypes), EC3DValnebexEventTypes.NONE), EC3DValnebexEventTypes)
        MyEndEvent = CType(Utils.GetEnum(xe.@EndEvent, GetType(EC3DValnebexEventTypes), EC3DValnebexEventTypes.NONE), EC3DValnebexEventTypes)
        MyFunc1 = CType(Utils.GetEnum(xe.@Func1, GetType(EAvgMaxMin), EAvgMaxMin.MAX), EAvgMaxMin)
        MyFunc2 = CType(Utils.GetEnum(xe.@Func2, GetType(EAvgMaxMin), EAvgMaxMin.MAX), EAvgMaxMin)
    End Sub

    ''' <summary>
    ''' An empty string means GetFullString shows no text for this entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function

    Friend Overrides Function GetHTML(ByVal format As Globals.ESearchItemFormat) As String
        Dim s As String = "<span style='color:blue;font-size:16'>" & MyXERef.ToString() & "</span>"
        If MyStartEvent <> EC3DValnebexEventTypes.NONE AndAlso MyEndEvent <> EC3DValnebexEventTypes.NONE Then
            s = s & "<span style='color:green;font-size:16'>(" & SearchableItems.AvgMaxMinStrings(MyFunc1) & "," & AvgMaxMinStrings(MyFunc2) & ")[" & EventNames(MyStartEvent) & " - " & EventNames(MyEndEvent) & "]</span>"
        ElseIf MyStartEvent <> EC3DValnebexEventTypes.NONE Then
            s = s & "<span style='color:green;font-size:16'>(" & AvgMaxMinStrings(MyFunc1) & ")[@" & EventNames(MyStartEvent) & "]</span>"
        Else
            s = s & "<span style='color:green;font-size:16'>(" & AvgMaxMinStrings(MyFunc1) & ")</span>"
        End If
        Return s & "<span style='color:blue;font-size:16'>" & SearchableItems.ComparisonStrings(ComparisonOperator) & " </span>" & GetValueHTML(format)
    End Function

    Friend Overrides ReadOnly Property FirstEvent() As EC3DValnebexEventTypes
        Get
            Return MyStartEvent
        End Get
    End Property

    Friend Overrides ReadOnly Property SecondEvent() As EC3DValnebexEventTypes
        Get
            Return MyEndEvent
        End Get
    End Property

    Friend Overrides ReadOnly Property FirstFunction() As EAvgMaxMin
        Get
            Return MyFunc1
        End Get
    End Property

    Friend Overrides ReadOnly Property SecondFunction() As EAvgMaxMin
        Get
            Return MyFunc2
        End Get
    End Property

    Friend Overrides Function SaveXML() As XElement
        Dim xe As New XElement(TimeSeriesEntryName)
        AddXMLAttributes(xe)
        Return xe
    End Function

    Protected Overrides Sub AddXMLAttributes(ByRef xe As XElement)
        MyBase.AddXMLAttributes(xe)
        xe.@StartEvent = MyStartEvent.ToString()
        xe.@EndEvent = MyEndEvent.ToString()
        xe.@Func1 = MyFunc1.ToString()
        xe.@Func2 = MyFunc2.ToString()
    End Sub

    Protected Overrides Function DoSearch(ByRef item As EclipseItem) As SType
        ' MyFunc2 is handed to TimeSeriesSearchResult for the first-level aggregation. MyFunc1
        ' then combines the values collected there through GetValue before the comparison.
        Return MySearchObject.GetValueFromTimeSeries(item, Variable, Component, MyStartEvent, MyEndEvent, New TimeSeriesSearchResult(MyFunc2)).GetValue(MyFunc1).Compare(MyComparisonItem, ComparisonOperator)
    End Function
End Class
#End Region

#Region "TimeSeriesSearchResult class"
''' <summary>
''' A running aggregate is built with AddBeforeCalc and turned into one stored value by Calc, while
''' Add stores a value directly. GetValue then reduces all stored values to a single SType.
''' </summary>
Friend Class TimeSeriesSearchResult
    Private MyFunc As EAvgMaxMin
    Private MyVal As Double
    Private MyCnt As Integer
    Private MyValues As New List(Of Double)
    Public ReadOnly Property IsValid() As Boolean
        Get
            ' True once at least one value has been stored, either through Add or through a Calc
            ' that had input.
            Return MyValues.Count > 0
        End Get
    End Property
    Public Sub New(ByVal func As EAvgMaxMin)
        MyFunc = func
        Init()
    End Sub
    ''' <summary>
    ''' Resets the running aggregate to the identity for its function: 0 for a sum, negative
    ''' infinity for MAX and positive infinity for MIN. Any other enum value throws.
    ''' </summary>
    Private Sub Init()
        MyCnt = 0
        Select Case MyFunc
            Case EAvgMaxMin.AVG
                MyVal = 0
            Case EAvgMaxMin.MAX
                MyVal = Double.NegativeInfinity
            Case EAvgMaxMin.MIN
                MyVal = Double.PositiveInfinity
            Case Else
                Throw New Exception("Unknown EAvgMaxMin Enum in Init() of TimeSeriesSearchResult")
        End Select
    End Sub


    Sub Add(ByVal d As Double)
        MyValues.Add(d)
    End Sub

    Sub AddBeforeCalc(ByVal v As Double)
        Select Case MyFunc
            Case EAvgMaxMin.AVG
                MyVal += v
            Case EAvgMaxMin.MAX
                If v > MyVal Then MyVal = v
            Case EAvgMaxMin.MIN
                If v < MyVal Then MyVal = v
            Case Else
                Throw New Exception("Error in Add() function in TimeSeriesResult. Unknown Enum.")
        End Select
        ' The count is kept for every function but is only used to divide for AVG.
        MyCnt += 1
    End Sub

    ''' <summary>
    ''' Does nothing when no values were accumulated, so an empty run adds no value. For AVG over 2,
    ''' 4 and 6 it stores 12 / 3 = 4, then resets for the next run.
    ''' </summary>
    Sub Calc()
        If MyCnt > 0 Then
            Select Case MyFunc
                Case EAvgMaxMin.AVG
                    MyValues.Add(MyVal / MyCnt)
                Case EAvgMaxMin.MAX, EAvgMaxMin.MIN
                    MyValues.Add(MyVal)
            End Select
            Init()
        End If
    End Sub

    ''' <summary>
    ''' An empty list gives Unknown, and a single value is returned as it is, whatever func is.
    ''' Several values are folded with func into a new result, which then holds exactly one value,
    ''' so the recursion stops after one level. For example, MAX over 3, 7 and 5 returns 7.
    ''' </summary>
    Function GetValue(ByVal func As EAvgMaxMin) As SType
        If MyValues.Count = 0 Then Return SType.Unknown
        If MyValues.Count = 1 Then Return New SDouble(MyValues(0))
        Dim res As New TimeSeriesSearchResult(func)
        For Each d As Double In MyValues
            res.AddBeforeCalc(d)
        Next
        res.Calc()
        Return res.GetValue(func)
    End Function

End Class

#End Region

#Region "SType class"
''' <summary>
''' Typed comparison value. The arithmetic hooks return the shared Unknown unless a subclass
''' overrides them.
''' </summary>
Friend MustInherit Class SType : Implements IComparable
    ''' <summary>
    ''' A single shared instance, which factories and defaults return in place of a value.
    ''' </summary>
    Friend Shared Unknown As New SUnknown
    Protected Sub New()

    End Sub
    Friend MustOverride Function IsValid() As Boolean
    Friend MustOverride Function ToDouble() As Double
    Friend MustOverride Function ToDate() As Date
    Friend MustOverride Function Compare(ByRef otherValue As SType, ByVal comparison As EComparisons) As SType
    Public MustOverride Overrides Function ToString() As String
    Friend MustOverride Function FromString(ByVal str As String) As Boolean
    Friend MustOverride Sub SetXMLAttribute(ByRef xe As XElement)
    Protected Overridable Function Plus(ByRef other As SType) As SType
        Return Unknown
    End Function
    Protected Overridable Function Minus(ByRef other As SType) As SType
        Return Unknown
    End Function
    Protected Overridable Function Mult(ByRef other As SType) As SType
        Return Unknown
    End Function
    Protected Overridable Function Div(ByRef other As SType) As SType
        Return Unknown
    End Function
    ''' <summary>
    ''' Each operator dispatches on the left operand's type only.
    ''' </summary>
    Public Shared Operator +(ByVal o1 As SType, ByVal o2 As SType) As SType
        Return o1.Plus(o2)
    End Operator
    Public Shared Operator -(ByVal o1 As SType, ByVal o2 As SType) As SType
        Return o1.Minus(o2)
    End Operator
    Public Shared Operator *(ByVal o1 As SType, ByVal o2 As SType) As SType
        Return o1.Mult(o2)
    End Operator
    Public Shared Operator /(ByVal o1 As SType, ByVal o2 As SType) As SType
        Return o1.Div(o2)
    End Operator

    ''' <summary>
    ''' Only the first attribute present is tried, in the order ComparisonString, ComparisonDate,
    ''' ComparisonNumber. If that one fails to parse, the result is Unknown and the remaining
    ''' attributes are not tried.
    ''' </summary>
    Friend Shared Function GetTypeFromXML(ByRef xe As XElement) As SType
        Dim st As SType
        If xe.@ComparisonString IsNot Nothing Then
            st = New SString("")
            If st.FromString(xe.@ComparisonString) Then Return st
        ElseIf xe.@ComparisonDate IsNot Nothing Then
            st = New SDate(Date.Now())
            If st.FromString(xe.@ComparisonDate) Then Return st
        ElseIf xe.@ComparisonNumber IsNot Nothing Then
            st = New SDouble(0)
            If st.FromString(xe.@ComparisonNumber) Then Return st
        End If
        Return Unknown
    End Function

    ''' <summary>
    ''' Nothing or empty text gives Unknown. Text containing the culture's decimal separator that
    ''' parses as a number comes first, then text containing the date separator that parses as a
    ''' date, then a plain number, then a plain date, and anything else becomes SString. With "." as
    ''' separator, "3.5" and "12" become SDouble and "abc" becomes SString.
    ''' </summary>
    Friend Shared Function CreateType(ByRef src As Object) As SType
        Dim d As Double
        Dim dt As Date
        If src Is Nothing OrElse src.ToString().Length = 0 Then Return Unknown
        If src.ToString().Contains(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator) AndAlso Double.TryParse(src.ToString(), d) Then
            Return New SDouble(d)
        ElseIf src.ToString().Contains(System.Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator) AndAlso DateTime.TryParse(src.ToString(), dt) Then
            Return New SDate(dt, src.ToString())
        ElseIf Double.TryParse(src.ToString(), d) Then
            Return New SDouble(d)
        ElseIf DateTime.TryParse(src.ToString(), dt) Then
            Return New SDate(dt, src.ToString())
        Else
            Return New SString(src.ToString())
        End If
    End Function

    ''' <summary>
    ''' Unknown is returned when the value is Nothing or does not parse as a Double.
    ''' </summary>
    Friend Shared Function CreateDouble(ByRef src As Object) As SType
        Dim d As Double
        If src Is Nothing OrElse Not Double.TryParse(src.ToString(), d) Then Return Unknown
        Return New SDouble(d)
    End Function

    ''' <summary>
    ''' Unknown is returned on failure. Unlike CreateType, this passes no source text to SDate.
    ''' </summary>
    Friend Shared Function CreateDate(ByRef src As Object) As SType
        Dim dt As Date
        If src Is Nothing OrElse Not DateTime.TryParse(src.ToString(), dt) Then Return Unknown
        Return New SDate(dt)
    End Function

    Protected MustOverride Function CompareForIComparable(ByVal obj As Object) As Integer

    ''' <summary>
    ''' IComparable support is delegated to each subclass's CompareForIComparable.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Return CompareForIComparable(obj)
    End Function

End Class
#End Region
