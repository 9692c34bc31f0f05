' Models gait events stored in the EVENT parameter group of a C3D file. C3DAddEvent is a plain
' time-and-type request. C3DEvent either wraps an existing entry by index or, from such a request,
' appends a new entry across the group's parallel arrays. Its type is derived from the context
' name and the icon id, and both are read back from the file on each access. Events sort by time
' and then by type. An event equals a request when the types match and the times agree within a
' tolerance.
Imports System.Xml.Linq

''' <summary>
''' Immutable request for a new event, holding its time in seconds and its type; it is passed to the
''' C3DEvent constructor and compared against existing events through C3DEvent.Equals.
''' </summary>
Public Class C3DAddEvent
    Private MyTime As Single
    Private MyType As EC3DValnebexEventTypes

    Public Sub New(ByVal time As Single, ByVal type As EC3DValnebexEventTypes)
        MyTime = time
        MyType = type
    End Sub

    Public ReadOnly Property Time() As Single
        Get
            Return MyTime
        End Get
    End Property

    Public ReadOnly Property Type() As EC3DValnebexEventTypes
        Get
            Return MyType
        End Get
    End Property

End Class

<System.Diagnostics.DebuggerDisplay("Type = {Type().ToString()}, Time = {Time()}")>
Public Class C3DEvent
    Inherits C3DBase
    Implements IComparable

    Public Sub New(ByVal index As Integer, ByRef file As C3DFile)
        MyBase.New(file, index, False)
    End Sub

    ''' <summary>
    ''' Appends a new event. Every EVENT array holds one slot per event, so each column is extended
    ''' in turn and must land at the same position.
    ''' </summary>
    Public Sub New(ByRef file As C3DFile, ByVal ev As C3DAddEvent)
        MyBase.New(file)
        Dim ContextIndex As Integer = 0
        Dim IconIndex As Integer = 0
        ' Splits the event type into a context (0 left, 1 right, 2 general) and an icon (foot
        ' contact, foot off, general). The Type property later combines the two again.
        Select Case ev.Type
            Case EC3DValnebexEventTypes.LeftFootContact
                ContextIndex = 0
                IconIndex = C3D_FootContactID
            Case EC3DValnebexEventTypes.LeftFootOff
                ContextIndex = 0
                IconIndex = C3D_FootOffID
            Case EC3DValnebexEventTypes.LeftGeneral
                ContextIndex = 0
                IconIndex = C3D_GeneralID
            Case EC3DValnebexEventTypes.RightFootContact
                ContextIndex = 1
                IconIndex = C3D_FootContactID
            Case EC3DValnebexEventTypes.RightFootOff
                ContextIndex = 1
                IconIndex = C3D_FootOffID
            Case EC3DValnebexEventTypes.RightGeneral
                ContextIndex = 1
                IconIndex = C3D_GeneralID
            Case EC3DValnebexEventTypes.GeneralFootContact
                ContextIndex = 2
                IconIndex = C3D_FootContactID
            Case EC3DValnebexEventTypes.GeneralFootOff
                ContextIndex = 2
                IconIndex = C3D_FootOffID
            Case EC3DValnebexEventTypes.GeneralGeneral
                ContextIndex = 2
                IconIndex = C3D_GeneralID
        End Select
        ' Each TIMES entry is a two-element array; the Time property reads element 1, so the event
        ' time goes there and element 0 stays 0.
        Dim NewTime() As Single = {0, ev.Time}
        ' The slot that CONTEXTS gets becomes this event's index, and every later column is
        ' checked against it.
        MyIndex = file.AddParameterValue(GroupName(), "CONTEXTS", C3DConstants.C3DValnebexContextNames(ContextIndex))
        ' If any column returns a different slot, the parallel arrays no longer line up, so
        ' construction stops with an exception instead of leaving a misaligned event.
        If file.AddParameterValue(GroupName(), "ICON_IDS", IconIndex) <> MyIndex Then Throw New Exception("C3D FORMAT ERROR")
        ' The label is looked up in the event type names by icon index, not by event type.
        If file.AddParameterValue(GroupName(), "LABELS", C3DConstants.C3DValnebexEventTypeNames(IconIndex)) <> MyIndex Then Throw New Exception("C3D FORMAT ERROR")
        If file.AddParameterValue(GroupName(), "DESCRIPTIONS", C3DConstants.C3DAddedByProCalc) <> MyIndex Then Throw New Exception("C3D FORMAT ERROR")
        ' New events are always attached to the file's first subject.
        If file.AddParameterValue(GroupName(), "SUBJECTS", file.GetSubject(0).Name) <> MyIndex Then Throw New Exception("C3D FORMAT ERROR")
        If file.AddParameterValue(GroupName(), "TIMES", NewTime) <> MyIndex Then Throw New Exception("C3D FORMAT ERROR")
        If file.AddParameterValue(GroupName(), "GENERIC_FLAGS", CByte(0)) <> MyIndex Then Throw New Exception("C3D FORMAT ERROR")
    End Sub

    ''' <summary>
    ''' Orders by time and breaks ties by type. Anything that is not a C3DEvent compares as equal
    ''' (0).
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is C3DEvent Then
            Dim ev As C3DEvent = obj
            If Time < ev.Time Then Return -1
            If Time > ev.Time Then Return +1
            If Type < ev.Type Then Return -1
            If Type > ev.Type Then Return +1
        End If
        Return 0
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        ' Two C3DEvent objects are equal only when they are the same instance.
        If TypeOf obj Is C3DEvent Then Return (obj Is Me)
        If TypeOf obj Is C3DAddEvent Then
            Dim ev As C3DAddEvent = obj
            Dim thisTime As Single = Me.Time
            ' A request matches when its type is identical and its time lies within plus or minus
            ' the tolerance of this event's time, both ends inclusive.
            If ev.Type <> Me.Type OrElse Not (ev.Time >= (thisTime - C3D_EVENT_TIME_TOLERANCE_IN_SECONDS)) OrElse Not (ev.Time <= (thisTime + C3D_EVENT_TIME_TOLERANCE_IN_SECONDS)) Then Return False
            Return True
        End If
        Return False
    End Function

    Protected Overrides Function CreateXML() As XElement
        Dim MyXMLElement As XElement = <Event Time=<%= Time %> Type=<%= Type.ToString() %> Subject=<%= Subject.Name %> GenericFlag=<%= GenericFlag %>/>

        Return New XElement(MyXMLElement)
    End Function

    Public Overrides Function Clone(ByVal index As Integer) As C3DBase
        Return New C3DEvent(index, MyFile)
    End Function

    Public Overrides Function GroupName() As String
        Return "EVENT"
    End Function

    Protected Overrides Function NameParamName() As String
        Return "LABELS"
    End Function

    Public ReadOnly Property Time() As Single
        Get
            ' A missing TIMES entry gives time 0.
            Dim t() As Single = MyFile.GetParameterValue(GroupName(), "TIMES", MyIndex, Nothing)
            If t Is Nothing Then Return 0
            Return t(1)
        End Get
    End Property

    Public ReadOnly Property Subject() As C3DSubject
        Get
            ' The subject and the context are stored as names and resolved through the file.
            Return MyFile.GetSubject(MyFile.GetParameterValue(GroupName(), "SUBJECTS", MyIndex, "").ToString())
        End Get
    End Property

    Public ReadOnly Property Context() As C3DContext
        Get
            Return MyFile.GetContext(MyFile.GetParameterValue(GroupName(), "CONTEXTS", MyIndex, "").ToString())
        End Get
    End Property

    Public ReadOnly Property IconID() As Integer
        Get
            Return MyFile.GetParameterValue(GroupName(), "ICON_IDS", MyIndex, -1)
        End Get
    End Property

    Public ReadOnly Property GenericFlag() As Integer
        Get
            Return MyFile.GetParameterValue(GroupName(), "GENERIC_FLAGS", MyIndex, 0)
        End Get
    End Property

    Public ReadOnly Property Type() As EC3DValnebexEventTypes
        Get
            Dim IconI As Integer = IconID()
            ' A context name outside the Valnebex names, or an icon other than 0 to 2, yields None.
            Dim ContextI As Integer = System.Array.IndexOf(C3DConstants.C3DValnebexContextNames, Context.Name)
            If ContextI >= 0 Then
                Select Case IconI
                    ' Inverts the constructor mapping as ContextI * 3 plus an offset (contact 0,
                    ' foot off 1, general 2). For example, the second context name (ContextI 1)
                    ' with the foot-off icon gives 1 * 3 + 1 = 4.
                    Case C3D_GeneralID : Return ContextI * 3 + 2
                    Case C3D_FootContactID : Return ContextI * 3
                    Case C3D_FootOffID : Return ContextI * 3 + 1
                End Select
            End If
            Return EC3DValnebexEventTypes.None
        End Get
    End Property

End Class
