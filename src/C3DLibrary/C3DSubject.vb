' Wraps one subject of the SUBJECTS group by index. The label prefix and marker set are read from
' the file on each access and emitted as a Subject XML element.
Imports System.Xml.Linq

Public Class C3DSubject
    Inherits C3DBase

    Public Sub New(ByVal index As Integer, ByRef file As C3DFile)
        MyBase.New(file, index, False)
    End Sub

    Public Overrides Function GroupName() As String
        Return "SUBJECTS"
    End Function

    Protected Overrides Function NameParamName() As String
        Return "NAMES"
    End Function

    Public Overrides Function Clone(ByVal index As Integer) As C3DBase
        Return New C3DSubject(index, MyFile)
    End Function

    Public ReadOnly Property LabelPrefix() As String
        Get
            ' A missing prefix reads as an empty string.
            Return MyFile.GetParameterValue("SUBJECTS", "LABEL_PREFIXES", MyIndex, "").ToString()
        End Get
    End Property

    Public ReadOnly Property MarkerSet() As String
        Get
            ' A missing marker set reads as "?" rather than empty.
            Return MyFile.GetParameterValue("SUBJECTS", "MARKER_SETS", MyIndex, "?").ToString()
        End Get
    End Property

    Protected Overrides Function CreateXML() As XElement
        Dim MyXMLElement As XElement = <Subject MarkerSet=<%= MarkerSet %> LabelPrefix=<%= LabelPrefix %>/>

        Return New XElement(MyXMLElement)
    End Function

End Class
