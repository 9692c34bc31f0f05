''' <summary>
''' Tracks one point type group of a C3D POINT group: its singular and plural parameter names, its
''' unit and its label list. One constructor loads an existing group from the file. The other
''' registers a new group from the constant tables. AddLabel keeps the local label array and the
''' file's plural parameter in step.
''' </summary>
Public Class C3DTypeGroup
    Public MySingularName As String
    Public MyPluralName As String
    Public MyUnit As String
    Private MyLabels() As String = {}
    Private MyFile As C3DFile

    Public Sub New(ByVal singularName As String, ByVal pluralName As String, ByRef file As C3DFile)

        MyFile = file
        MySingularName = singularName
        MyPluralName = pluralName

        'dodgy C3D file handler!
        If MySingularName = "MODELEDMARKER" Then MySingularName = "MODELED_MARKER"
        If MyPluralName = "MODELEDMARKERS" Then MyPluralName = "MODELED_MARKERS"

        'get the C3D unit
        MyUnit = MyFile.GetParameterValue("POINT", MySingularName & "_UNITS", 0, "").ToString()

        'get the labels
        Dim length As Integer = MyFile.GetParameterLength("POINT", MyPluralName)
        ' With no labels, length is 0 and ReDim to -1 gives an empty array.
        ReDim MyLabels(length - 1)
        For index As Integer = 0 To length - 1
            MyLabels(index) = MyFile.GetParameterValue("POINT", MyPluralName, index, "").ToString()
        Next

    End Sub

    ''' <summary>
    ''' Registers a new group taken from the constant tables at typeGroupIndex. TYPE_GROUPS gets a
    ''' {plural, singular} pair. The label list starts empty.
    ''' </summary>
    Public Sub New(ByVal typeGroupIndex As Integer, ByRef file As C3DFile)

        MyFile = file
        MySingularName = C3DConstants.C3D_TYPEGROUPS(typeGroupIndex)
        MyPluralName = C3DConstants.C3D_TYPEGROUPS_PLURAL(typeGroupIndex)
        MyUnit = C3DConstants.C3D_TYPEGROUPS_UNITS(typeGroupIndex)
        MyFile.AddParameterValue("POINT", "TYPE_GROUPS", New String() {MyPluralName, MySingularName})
        MyFile.SetParameterValue("POINT", MySingularName & "_UNITS", MyUnit, -1)
    End Sub

    Public Sub AddLabel(ByVal label As String)
        ' Duplicate labels are ignored, so neither the local list nor the file grows twice for one
        ' label.
        If System.Array.IndexOf(MyLabels, label) >= 0 Then Exit Sub
        ReDim Preserve MyLabels(MyLabels.Length)
        MyLabels(MyLabels.Length - 1) = label
        MyFile.AddParameterValue("POINT", MyPluralName, label)
    End Sub

    Public ReadOnly Property Unit() As String
        Get
            Return MyUnit
        End Get
    End Property

    Public Function Contains(ByVal label As String) As Boolean

        If MyLabels Is Nothing Then
            ReDim Preserve MyLabels(MyFile.GetParameterLength("POINT", MyPluralName) - 1)
            For index As Integer = 0 To MyLabels.Length - 1
                MyLabels(index) = MyFile.GetParameterValue("POINT", MyPluralName, index, "").ToString()
            Next
        End If

        ' Label matching is exact and case-sensitive against the labels held in memory.
        Return System.Array.IndexOf(MyLabels, label) >= 0

    End Function

End Class
