''' <summary>
''' Provides per-file-type search access to an EclipseItem, chosen from the file type of the
''' scheme's MyXERef. InstantiateSearchClass is the entry point and returns SearchC3D, SearchENF or
''' SearchMP, or SearchUnknown when the type is unmatched or could not be read. Each base member
''' returns an empty or Unknown result, so a subclass overrides only the queries its file type
''' supports. The scheme passed in is kept in MyScheme.
''' </summary>
Friend MustInherit Class SearchBase
    Protected MyScheme As SearchSchemeEntry
    Protected Sub New(ByRef scheme As SearchSchemeEntry)
        MyScheme = scheme
    End Sub
    Shared Function InstantiateSearchClass(ByRef scheme As SearchSchemeEntry) As SearchBase
        ' Any exception thrown while reading the file type is swallowed, so this factory never
        ' throws and falls through to SearchUnknown.
        Try
            Select Case scheme.MyXERef.GetFiletype
                Case SearchableItems.EFileTypes.C3D
                    Return New SearchC3D(scheme)
                Case SearchableItems.EFileTypes.ENF
                    Return New SearchENF(scheme)
                Case SearchableItems.EFileTypes.MP
                    Return New SearchMP(scheme)
            End Select
        Catch ex As Exception
        End Try
        Return New SearchUnknown(scheme)
    End Function
    Friend  Overridable Function Exists(ByRef item As EclipseItem) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The default adds nothing and hands back the same searchObject the caller supplied.
    ''' </summary>
    Friend Overridable Function GetValueFromTimeSeries(ByRef item As EclipseItem, ByVal varName As String, ByVal comp As Integer, ByVal startEvent As C3DLibrary.EC3DValnebexEventTypes, ByVal endEvent As C3DLibrary.EC3DValnebexEventTypes, ByRef searchObject As TimeSeriesSearchResult) As TimeSeriesSearchResult
        Return searchObject
    End Function
    Friend Overridable Function GetEventPairs(ByRef item As EclipseItem, ByVal startEvent As C3DLibrary.EC3DValnebexEventTypes, ByVal endEvent As C3DLibrary.EC3DValnebexEventTypes) As Single(,)
        ' A zero-by-zero array, so GetLength(0) is 0 and a loop over the pairs runs no times.
        Return New Single(-1, -1) {}
    End Function
    Friend Overridable Function GetEvents(ByRef item As EclipseItem, ByVal startEvent As C3DLibrary.EC3DValnebexEventTypes) As Single()
        Return {}
    End Function
    ''' <summary>
    ''' The default ignores searchUpwards and never consults parent items.
    ''' </summary>
    Friend Overridable Function GetParameter(ByRef item As EclipseItem, ByVal groupName As String, ByVal paramName As String, Optional ByVal searchUpwards As Boolean = False) As SType
        Return SType.Unknown
    End Function
    Friend Overridable Function GetCreationDate(ByRef item As EclipseItem) As SType
        Return SType.Unknown
    End Function
    Friend Overridable Function GetLastModifiedDate(ByRef item As EclipseItem) As SType
        Return SType.Unknown
    End Function
End Class
