''' <summary>
''' Reads search parameters from the item's MP data, ignoring groupName and searchUpwards.
''' SUBJECTNAME instead returns the item's own name.
''' </summary>
Class SearchMP
    Inherits SearchBase
    Sub New(ByRef scheme As SearchSchemeEntry)
        MyBase.New(scheme)
    End Sub
    Friend Overrides Function Exists(ByRef item As EclipseItem) As Boolean
        Return item.MP.Exists
    End Function
    Friend Overrides Function GetParameter(ByRef item As EclipseItem, ByVal groupName As String, ByVal paramName As String, Optional ByVal searchUpwards As Boolean = False) As SType
        If paramName = "SUBJECTNAME" Then
            Return New SString(item.Name)
        Else
            Return SType.CreateType(item.MP.GetValue(paramName))
        End If
    End Function
End Class
