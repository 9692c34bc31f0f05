Imports System.Xml.Linq

''' <summary>
''' Base for an item catalogued in a file's parameters. The item is found by its index within its
''' parameter group.
''' </summary>
Public MustInherit Class C3DBase

    Protected MyFile As C3DFile     'reference to the file which contains the catalogued item stored here
    Protected MyIndex As Integer    'index of the item that this object represents

    Protected MyName As String = "" 'name of the catalogued item described in this object
    Protected MyDataStillNeedsToBeRead As Boolean = False  'flag to determine whether the data for this catalogued item has been read from the file

    'FOR CLONING
    Public MustOverride Function Clone(ByVal index As Integer) As C3DBase

    'PARAMETER-RELATED FUNCTIONS
    Public MustOverride Function GroupName() As String
    Protected MustOverride Function NameParamName() As String


    'FOR DOING XML
    Protected MustOverride Function CreateXML() As XElement

    'CONSTRUCTOR
    Protected Sub New(ByRef file As C3DFile, ByVal index As Integer, ByVal DataStillNeedsToBeRead As Boolean)
        MyFile = file
        MyIndex = index
        MyDataStillNeedsToBeRead = DataStillNeedsToBeRead
    End Sub

    ''' <summary>
    ''' This constructor leaves the index at 0 and the read flag False.
    ''' </summary>
    Protected Sub New(ByRef file As C3DFile)
        MyFile = file
    End Sub

    'PARAMETER GETTERS (common to all)

    Public Overridable ReadOnly Property Name() As String
        Get
            ' An empty name is not cached, so it is looked up again on every call.
            If MyName = "" Then
                MyName = MyFile.GetParameterValue(Me.GroupName, Me.NameParamName, MyIndex, "").ToString
            End If
            Return MyName
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return MyFile.GetParameterValue(Me.GroupName, C3D_DESCRIPTIONS, MyIndex, "").ToString
        End Get
    End Property


    'HANDLY NOT-DEFINED-IN-C3D PARAMETER GETTERS
    Public ReadOnly Property VideoFrequency() As Double
        Get
            Return MyFile.VideoRate
        End Get
    End Property

    Public ReadOnly Property AnalogFrequency() As Double
        Get
            ' For example, 100 Hz video with 10 samples per frame gives 1000 Hz.
            Return (MyFile.VideoRate * MyFile.AnalogToVideoRatio)
        End Get
    End Property

    Public Overridable ReadOnly Property FirstValidFrame() As Integer
        Get
            Return MyFile.StartFrame
        End Get
    End Property

    Public Overridable ReadOnly Property LastValidFrame() As Integer
        Get
            Return MyFile.EndFrame
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is C3DBase Then
            ' Items are equal only to themselves, while a string matches by name.
            Return obj Is Me
        ElseIf TypeOf obj Is String Then
            Return DirectCast(obj, String) = Name
        End If
        Return False
    End Function

    'OTHER FUNCTIONS

    Public Sub AddXML(ByRef xe As XElement)
        Dim xe2 As XElement
        Dim nameName As XName = "Name"
        Dim descName As XName = "Description"

        xe2 = CreateXML()
        ' Set after CreateXML, so this overrides any Name the subclass wrote. An empty description
        ' is left out.
        xe2.SetAttributeValue(nameName, Name)
        If Not String.IsNullOrEmpty(Description) Then
            xe2.SetAttributeValue(descName, Description)
        End If
        xe.Add(xe2)

    End Sub

End Class
