' Wraps one force plate of the FORCE_PLATFORM group by plate index. Type, corners and origin are
' read per plate from the file. The analog channel indices come from the file's own plate mapping.
' CreateXML writes all of these as text attributes.
Imports System.Xml.Linq

Public Class C3DForcePlate
    Inherits C3DBase

    Public Sub New(ByVal index As Integer, ByRef file As C3DFile)
        MyBase.New(file, index, False)
        ' The name is generated and 1-based: index 0 becomes "Force plate 1".
        MyName = "Force plate " & (index + 1).ToString()
    End Sub

    Public Overrides Function Clone(ByVal index As Integer) As C3DBase
        Return New C3DForcePlate(index, MyFile)
    End Function

    Public Overrides Function GroupName() As String
        Return "FORCE_PLATFORM"
    End Function

    Protected Overrides Function NameParamName() As String
        Return ""
    End Function

    Public ReadOnly Property ZeroRange As Integer()
        Get
            ' ZERO is read at positions 0 and 1 whatever the plate index, so every plate reports
            ' the same range. Missing values default to 1 and 0.
            Dim ZRange(1) As Integer
            ZRange(0) = MyFile.GetParameterValue("FORCE_PLATFORM", "ZERO", 0, 1)
            ZRange(1) = MyFile.GetParameterValue("FORCE_PLATFORM", "ZERO", 1, 0)
            Return ZRange
        End Get
    End Property

    Protected Overrides Function CreateXML() As XElement
        Dim MyXMLElement As XElement = <ForcePlate Type=<%= PlateType() %> Corners=<%= C3DConstants.SingleArrayToString(Corners) %> Origin=<%= C3DConstants.SingleArrayToString(Origin) %> ChannelIndices=<%= C3DConstants.IntegerArrayToString(AnalogChannelIndices()) %>/>

        Return New XElement(MyXMLElement)
    End Function

    Public ReadOnly Property Corners() As Single(,)
        Get
            ' Returns a two-dimensional array, or Nothing when the plate has no CORNERS entry.
            Return MyFile.GetParameterValue("FORCE_PLATFORM", "CORNERS", MyIndex, Nothing)
        End Get
    End Property

    Public ReadOnly Property Origin() As Single()
        Get
            Return MyFile.GetParameterValue("FORCE_PLATFORM", "ORIGIN", MyIndex, Nothing)
        End Get
    End Property

    Public ReadOnly Property PlateType() As Integer
        Get
            ' Plate type defaults to 2 when TYPE has no entry for this plate.
            Return MyFile.GetParameterValue("FORCE_PLATFORM", "TYPE", MyIndex, 2)
        End Get
    End Property

    Public ReadOnly Property AnalogChannelIndices() As Integer()
        Get
            Return MyFile.GetIndicesForPlate(MyIndex)
        End Get
    End Property

End Class
