''' <summary>
''' A fallback with only base defaults, returning empty or Unknown results.
''' </summary>
Class SearchUnknown
    Inherits SearchBase
    Sub New(ByRef scheme As SearchSchemeEntry)
        MyBase.New(scheme)
    End Sub
End Class
