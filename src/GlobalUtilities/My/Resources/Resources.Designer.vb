Namespace My.Resources
    
    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache et utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GlobalUtilities.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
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
        '''  Recherche une chaîne localisée semblable à &quot;A channel named {0} already exists in the scheme file {1}&quot;.
        '''</summary>
        Friend ReadOnly Property ChannelString() As String
            Get
                Return ResourceManager.GetString("ChannelString", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à legenda.
        '''</summary>
        Friend ReadOnly Property ContextGeneral() As String
            Get
                Return ResourceManager.GetString("ContextGeneral", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à legendg.
        '''</summary>
        Friend ReadOnly Property ContextLeft() As String
            Get
                Return ResourceManager.GetString("ContextLeft", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à legendd.
        '''</summary>
        Friend ReadOnly Property ContextRight() As String
            Get
                Return ResourceManager.GetString("ContextRight", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à Default.
        '''</summary>
        Friend ReadOnly Property DefaultString() As String
            Get
                Return ResourceManager.GetString("DefaultString", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à Contact.
        '''</summary>
        Friend ReadOnly Property EventContact() As String
            Get
                Return ResourceManager.GetString("EventContact", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à General.
        '''</summary>
        Friend ReadOnly Property EventGeneral() As String
            Get
                Return ResourceManager.GetString("EventGeneral", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à EventName_Offset.
        '''</summary>
        Friend ReadOnly Property EventOff() As String
            Get
                Return ResourceManager.GetString("EventOff", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à Failed to read the scheme file.
        '''</summary>
        Friend ReadOnly Property FailedToReadSchemeFile() As String
            Get
                Return ResourceManager.GetString("FailedToReadSchemeFile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à Failed to save the scheme file.
        '''</summary>
        Friend ReadOnly Property FailedToSaveSchemeFile() As String
            Get
                Return ResourceManager.GetString("FailedToSaveSchemeFile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à PowerPoint application was not found.
        '''</summary>
        Friend ReadOnly Property PPApplicationNotFound() As String
            Get
                Return ResourceManager.GetString("PPApplicationNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à The destination folder for PowerPoint files was not found.
        '''</summary>
        Friend ReadOnly Property PPFolderNotFound() As String
            Get
                Return ResourceManager.GetString("PPFolderNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à Icon file not found.
        '''</summary>
        Friend ReadOnly Property PPValnebexFolderNotFound() As String
            Get
                Return ResourceManager.GetString("PPValnebexFolderNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Recherche une chaîne localisée semblable à Subject.
        '''</summary>
        Friend ReadOnly Property SubjectString() As String
            Get
                Return ResourceManager.GetString("SubjectString", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
