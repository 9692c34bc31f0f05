Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SchemeWidget.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to delete the scheme.
        '''</summary>
        Friend ReadOnly Property ConfirmDeleteScheme() As String
            Get
                Return ResourceManager.GetString("ConfirmDeleteScheme", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The name contains characters that are not allowed in a file name. Please type another name..
        '''</summary>
        Friend ReadOnly Property ContainsIllegalChars() As String
            Get
                Return ResourceManager.GetString("ContainsIllegalChars", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This name is already in use. Please type another name..
        '''</summary>
        Friend ReadOnly Property NameAlreadyInUse() As String
            Get
                Return ResourceManager.GetString("NameAlreadyInUse", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The scheme has been changed. Do you want to save the changes?.
        '''</summary>
        Friend ReadOnly Property SaveChangesScheme() As String
            Get
                Return ResourceManager.GetString("SaveChangesScheme", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Type a name and press Enter.
        '''</summary>
        Friend ReadOnly Property TypeNameAndEnter() As String
            Get
                Return ResourceManager.GetString("TypeNameAndEnter", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
