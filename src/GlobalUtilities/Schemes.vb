Imports System.IO
Imports System.Xml.Linq

Public Module Schemes

    Public Class SchemeList : Inherits ArrayList

        Dim MyDefaultItem As EditableItemBaseClass

        Public Sub New()

        End Sub

        Public Sub LoadSchemes(ByRef defaultItem As EditableItemBaseClass,
                Optional bForceDefaultAtTop As Boolean = False)
            ' Initialise list of scheme with default item

            MyDefaultItem = CType(defaultItem.Clone(defaultItem.GetName()), EditableItemBaseClass)
            Me.Clear()

            Try
                Dim folder As String = defaultItem.GetFolder()
                If Not System.IO.Directory.Exists(folder) Then
                    System.IO.Directory.CreateDirectory(folder)
                Else
                    Dim file As String
                    ' Read all schemes
                    For Each file In Directory.GetFiles(folder, "*" & defaultItem.GetExtension())
                        ' Load a scheme
                        Dim schemeName As String = System.IO.Path.GetFileNameWithoutExtension(file)
                        ' Each file becomes a clone of the default item named after the file. It
                        ' is added even if Load fails, because Load reports the error instead of
                        ' throwing.
                        Dim theItem = defaultItem.Clone(schemeName)
                        theItem.Load()
                        ' With bForceDefaultAtTop, the scheme named like the default goes to index
                        ' 0 whatever its file order.
                        If schemeName = MyDefaultItem.GetName() AndAlso bForceDefaultAtTop <> False Then
                            Me.Insert(0, theItem)
                        Else
                            Me.Add(theItem)
                        End If
                    Next file
                End If
            Catch ex As Exception
                ' The first failure ends the scan. Schemes read before it stay in the list.
                MessageBox.Show(ex.Message)
            End Try

            ' Make sure there is at least the default scheme in the list
            If Me.Count = 0 OrElse
                    (bForceDefaultAtTop AndAlso Me.IndexOf(defaultItem.GetName()) < 0) Then
                ' After loading the list is never empty. The default item itself is inserted here,
                ' not a clone.
                Me.Insert(0, defaultItem)
            End If

            ' Initialize the default scheme
            defaultItem.Initialize()
        End Sub

        Public Function GetNames() As String()
            Return GetNamesFromList(Me)
        End Function

        Public Overloads Function Contains(name As String) As Boolean
            For Each item As EditableItemBaseClass In Me
                ' ToString returns the name, so matching is exact and case-sensitive.
                If item.ToString() = name Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function GetScheme(name As String) As EditableItemBaseClass

            If name Is Nothing Then
                MsgBox("name")
            End If

            If MyDefaultItem Is Nothing Then
                MsgBox("MyDefaultItem")
            End If

            ' Guarantees that Me(0) exists, so an unknown name falls back to the first scheme.
            If Me.Count = 0 Then
                ' At least, add one scheme
                Me.Add(MyDefaultItem.Clone(MyDefaultItem.GetName()))
            End If

            ' Search for the desired scheme
            For Each item As EditableItemBaseClass In Me
                If item.ToString() = name Then
                    Return item
                End If
            Next

            ' Return the first scheme, it must exist as explained above
            Return Me(0)
        End Function

        Public Sub AddScheme(ByRef scheme As EditableItemBaseClass)
            Me.Add(scheme)
        End Sub

        Public Sub RemoveScheme(ByRef scheme As EditableItemBaseClass)
            Me.Remove(scheme)
        End Sub

    End Class

    Public MustInherit Class EditableItemBaseClass

        ' Members
        Public MyBaseScheme As String = ""

        Protected Name As String
        Protected XMLRoot As XElement = Nothing

        ' Abstract functions to be overridden
        Public MustOverride Function GetExtension() As String
        Protected MustOverride Function GetFolderName() As String
        Public MustOverride Function Clone(n As String) As Object
        Public MustOverride Sub Initialize()
        Protected MustOverride Sub ReadXMLFile()
        Protected MustOverride Sub SaveXMLFile()
        Protected MustOverride Function GetSchemeList() As SchemeList

        ' Generate variables from XML file. If you override this function
        ' don't forget to call this function at the end of your implementation
        Public Overridable Sub GenerateVariablesFromXMLFile()

            ' Initialize
            PrepareToReadXMLFile()

            ' Read XML
            If XMLRoot Is Nothing Then
                ' The default CreateXMLRoot returns Nothing, so AddEntriesFromXML can receive
                ' Nothing.
                XMLRoot = CreateXMLRoot()
            End If

            ' Read from base scheme first to load unset parameters
            If Not String.IsNullOrEmpty(Me.MyBaseScheme) Then
                ' Scheme is based on another scheme.
                ' Security: check that the base scheme exists. It can be deleted manually with no link check
                ' from GlobalUtilities
                Dim schemeIndex As Integer = Array.IndexOf(GetSchemeList().GetNames(), Me.MyBaseScheme)
                ' A base scheme can be deleted by hand. If it is missing, only this scheme's own
                ' entries are read.
                If schemeIndex >= 0 Then
                    ' The base is reloaded from its file before its root is read. Its entries go
                    ' in first with bFromBaseScheme True, and this scheme's entries follow.
                    GetSchemeList().GetScheme(Me.MyBaseScheme).Load()
                    Dim baseXMLRoot As XElement = GetSchemeList().GetScheme(Me.MyBaseScheme).GetXMLRoot()
                    AddEntriesFromXML(baseXMLRoot, True)
                End If
            End If

            ' Read XML file of this scheme
            AddEntriesFromXML(XMLRoot, False)

            ' Now, after reading all values, some values may not be initialized
            FinalizeVariableGeneration()
        End Sub

        Protected Overridable Sub PrepareToReadXMLFile()

        End Sub

        Protected Overridable Function CreateXMLRoot() As XElement
            Return Nothing
        End Function

        Protected Overridable Sub AddEntriesFromXML(ByRef xe As XElement, ByVal bFromBaseScheme As Boolean)

        End Sub

        Protected Overridable Sub FinalizeVariableGeneration()

        End Sub


        ' Delete the scheme and its associated xml file
        Public Overridable Sub Delete()
            Dim schemeFile As String = GetSchemeFileName()
            If My.Computer.FileSystem.FileExists(schemeFile) Then
                ' Only the file is deleted; the scheme stays in any SchemeList until RemoveScheme
                ' is called.
                My.Computer.FileSystem.DeleteFile(schemeFile)
            End If
        End Sub

        ' Constructor
        Protected Sub New(ByVal n As String)
            Name = n
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ' Return the name of the scheme
        Public Function GetName() As String
            Return Name
        End Function

        ' Return the root of the scheme file
        Public Function GetXMLRoot() As XElement
            Return XMLRoot
        End Function

        ' Get the folder associated with this scheme
        Public Function GetFolder() As String
            If Utils.UsePublicDataFoldersInsteadOfProgramData Then
                Return System.IO.Path.Combine(GetPublicDocumentsFolder(True), GetFolderName())
            End If
            Return System.IO.Path.Combine(GetProgramDataFolder(), GetFolderName())
        End Function

        Public Sub CopySchemesFromProgramDataToPublicFolders()
            ' Errors are swallowed. A missing program data folder makes GetFiles throw, so nothing
            ' is copied.
            Try
                If Utils.UsePublicDataFoldersInsteadOfProgramData Then
                    Dim file As String
                    Dim dest As String
                    ' Parse files in Program Folder
                    For Each file In Directory.GetFiles(
                            System.IO.Path.Combine(GetProgramDataFolder(), GetFolderName()),
                            "*" & GetExtension())
                        ' Add the its missing path if found in program folder
                        dest = System.IO.Path.Combine(GetPublicDocumentsFolder(True), GetFolderName())
                        dest = System.IO.Path.Combine(dest, System.IO.Path.GetFileName(file))
                        ' Files already in the public folder are never overwritten; only missing
                        ' ones are copied.
                        If Not System.IO.File.Exists(dest) Then
                            My.Computer.FileSystem.CopyFile(file, dest)
                        End If
                    Next file
                End If
            Catch ex As Exception

            End Try
        End Sub

        ' Get the xml file name for the scheme
        Public Function GetSchemeFileName() As String
            ' GetExtension must include the dot, because "*" & GetExtension() is the search
            ' pattern. Example: name "Dark" with ".xml" gives <folder>\Dark.xml.
            Return System.IO.Path.Combine(GetFolder(), Name & GetExtension())
        End Function

        ' Override equality operator
        Public Overrides Function Equals(obj As Object) As Boolean
            ' A string argument matches by scheme name. Any other object matches only itself, so
            ' Remove drops that exact instance.
            If obj.GetType() Is GetType(String) Then
                ' In case of a string, compare only the title
                Return (Name = obj)
            Else
                Return (obj Is Me)
            End If
        End Function

        Public Sub Load()
            ' Get file name
            Try
                Dim file As String = GetSchemeFileName()
                If My.Computer.FileSystem.FileExists(file) Then
                    ' If the file is missing, XMLRoot and MyBaseScheme keep their previous values.
                    XMLRoot = XDocument.Load(file).Root
                    If XMLRoot.@BaseScheme IsNot Nothing Then
                        Me.MyBaseScheme = XMLRoot.@BaseScheme
                    Else
                        ' A missing BaseScheme attribute means no base scheme.
                        Me.MyBaseScheme = ""
                    End If
                    ' To be defined by the derived class
                    ReadXMLFile()
                End If
            Catch ex As Exception
                MsgBox(My.Resources.FailedToReadSchemeFile & " " & Name)
            End Try
        End Sub

        Public Sub Save()
            Try
                ' To be defined by the derived class
                SaveXMLFile()
                ' And save it
                If Not String.IsNullOrEmpty(Me.MyBaseScheme) Then
                    XMLRoot.@BaseScheme = Me.MyBaseScheme
                Else
                    ' An empty base is written as an empty attribute, which Load reads back as "".
                    XMLRoot.@BaseScheme = ""
                End If
                ' SaveXMLFile must leave XMLRoot set; any failure is reported as a save failure
                ' and not rethrown.
                XMLRoot.Save(GetSchemeFileName())
            Catch ex As Exception
                MsgBox(My.Resources.FailedToSaveSchemeFile & " " & Name)
            End Try
        End Sub

        Public Function HasChanged() As Boolean
            Dim oldRoot As XElement = XMLRoot
            Dim bUnchanged As Boolean = False
            ' XMLRoot is cleared so SaveXMLFile builds a fresh root from the current values; the
            ' stored root is put back afterwards, so this check never changes the scheme.
            XMLRoot = Nothing
            SaveXMLFile()
            If XMLRoot IsNot Nothing Then
                ' Update/set desired attribute values
                If Not String.IsNullOrEmpty(Me.MyBaseScheme) Then
                    ' The same BaseScheme rule as Save, so an unchanged base link does not show up
                    ' as a difference.
                    XMLRoot.@BaseScheme = Me.MyBaseScheme
                Else
                    XMLRoot.@BaseScheme = ""
                End If
                ' Compare them
                bUnchanged = XNode.DeepEquals(XMLRoot, oldRoot)
            End If
            XMLRoot = oldRoot
            ' DeepEquals is True when the two roots are identical, so the result is negated. If
            ' SaveXMLFile produced no root, the scheme counts as changed.
            Return Not bUnchanged
        End Function

    End Class

End Module
