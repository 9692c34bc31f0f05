' Wraps one computed value of the ANALYSIS group by index. Its context and subject are stored as
' names and resolved through the owning file. Its unit and value are read on each access.
' CreateXML turns all four into a Parameter element.
Imports System.Xml.Linq

Public Class C3DParameter
    Inherits C3DBase

    Public Sub New(ByVal index As Integer, ByRef file As C3DFile)
        MyBase.New(file, index, False)
    End Sub

    Public Overrides Function Clone(ByVal index As Integer) As C3DBase
        Return New C3DParameter(index, MyFile)
    End Function

    Public Overrides Function GroupName() As String
        Return "ANALYSIS"
    End Function

    Protected Overrides Function NameParamName() As String
        Return "NAMES"
    End Function

    Public ReadOnly Property Context() As C3DContext
        Get
            Return MyFile.GetContext(MyFile.GetParameterValue("ANALYSIS", "CONTEXTS", MyIndex, "").ToString())
        End Get
    End Property

    Public ReadOnly Property Subject() As C3DSubject
        Get
            Return MyFile.GetSubject(MyFile.GetParameterValue("ANALYSIS", "SUBJECTS", MyIndex, "").ToString())
        End Get
    End Property

    Public ReadOnly Property Unit() As String
        Get
            Return MyFile.GetParameterValue("ANALYSIS", "UNITS", MyIndex, "").ToString()
        End Get
    End Property

    Public ReadOnly Property Value() As Single
        Get
            ' VALUES is read with a Double default of 0 and narrowed to Single, so a missing value
            ' reads as 0.
            Return CSng(MyFile.GetParameterValue("ANALYSIS", "VALUES", MyIndex, 0.0R))
        End Get
    End Property

    Protected Overrides Function CreateXML() As XElement
        ' Context.Name and Subject.Name are dereferenced directly, so this needs the stored names
        ' to resolve through the file.
        Dim MyXMLElement As XElement = <Parameter Context=<%= Context.Name %> Subject=<%= Subject.Name %> Unit=<%= Unit %> Value=<%= Value %>/>

        Return New XElement(MyXMLElement)
    End Function

End Class
