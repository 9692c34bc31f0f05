''' <summary>
''' Resolves search parameters for an item from its ENF data. FILENAME and SUBJECTNAME come straight
''' from the item. Other names are read from ENF, optionally falling back to ancestor items. A value
''' with at least six comma-separated parts is tried as a date before generic conversion.
''' </summary>
Class SearchENF
    Inherits SearchBase
    Sub New(ByRef scheme As SearchSchemeEntry)
        MyBase.New(scheme)
    End Sub
    Friend Overrides Function Exists(ByRef item As EclipseItem) As Boolean
        Return item.ENF.Exists
    End Function
    Friend Overrides Function GetParameter(ByRef item As EclipseItem, ByVal groupName As String, ByVal paramName As String, Optional ByVal searchUpwards As Boolean = False) As SType
        ' These names are answered before the ENF lookup, so ENF entries with these keys are never
        ' read.
        Select Case paramName
            Case "FILENAME" : Return New SString(item.Name)
            Case "SUBJECTNAME" : Return New SString(item.SubjectName)
        End Select
        Dim invalues As String = item.ENF.GetValue(paramName)
        If String.IsNullOrEmpty(invalues) Then
            If searchUpwards AndAlso item.Parent IsNot Nothing Then
                ' Recursing with searchUpwards True climbs ancestors until a non-empty value is
                ' found or Parent is Nothing.
                Return GetParameter(item.Parent, groupName, paramName, True)
            Else
                Return SType.Unknown
            End If
        End If

        'Check content
        Dim parsedDate As DateTime
        ' Parts are read as year, month, day, hour, minute and second. Parts after the sixth are
        ' ignored.
        If invalues.Split(","c).Length >= 6 Then
            'There are values separated by commas > can be a date in format YYYY,MM,DD,HH,MM,SS
            Try
                Dim stringvalues As String() = invalues.Split(","c)
                parsedDate = New DateTime(Integer.Parse(stringvalues(0)), _
                                            Integer.Parse(stringvalues(1)), _
                                            Integer.Parse(stringvalues(2)), _
                                            Integer.Parse(stringvalues(3)), _
                                            Integer.Parse(stringvalues(4)), _
                                            Integer.Parse(stringvalues(5)))
                Return New SDate(parsedDate)
            Catch ex As Exception
            End Try
        End If

        ' Also reached when date parsing fails or a part is out of range.
        Return SType.CreateType(invalues)
    End Function
End Class
