' Models one node of a folder-and-file tree: either a folder or a group of files that share a base
' name. The constructor sets the node's type from the file extension, or else SetNodeType works it
' out from a companion ENF file or from the collected extensions. The C3D, MP and ENF side files
' are opened lazily from the extensionless FilePath, cached, and dropped again by Dispose. Search
' results are stored by position, matching the variable list passed to the constructor, and Prop0
' to Prop9 read them back. The E-named properties climb the parent chain to find the nearest node
' of a given type.
Imports System.IO
Imports System.Diagnostics
Imports FastDirectorySearch
Imports C3DLibrary

<DebuggerDisplay("Name = {MyName}, Type = {MyType.ToString()} Folder = {MyFolder}")> _
    Friend Class EclipseItem

    Private MyIsMarked As Boolean = False
    Private MyIsFolder As Boolean = False
    Private MyParent As EclipseItem = Nothing
    ''' <summary>
    ''' For an existing file, MyName is the base name with up to two extensions removed. For a
    ''' folder it is the last path segment.
    ''' </summary>
    Private MyFolder As String = Nothing, MyName As String = Nothing, MySubjectName As String = Nothing
    Private MyType As ENodeTypes = ENodeTypes.EUnknownNode
    ''' <summary>
    ''' Starts with the constructor file's extension, and AddExtension appends the others that share
    ''' the base name. SetNodeType falls back to this list when no companion ENF file exists.
    ''' </summary>
    Private MyExtensions As New List(Of String)

    ''' <summary>
    ''' Caches filled on first access to C3D, MP and ENF, and cleared by Dispose.
    ''' </summary>
    Private MyC3D As C3DFile = Nothing
    Private MyMPFile As MPFile = Nothing
    Private MyENFFile As ENFFile = Nothing

    ''' <summary>
    ''' The caller's list is kept by reference. Result slot i belongs to the variable at index i in
    ''' this list.
    ''' </summary>
    Private MySearchVariables As List(Of String)
    Private MyResults As SType()

    Private MySearchAlsoParentENFFiles As Boolean = False


    ''' <summary>
    ''' Builds the path from the base name plus the C3D extension, so it finds the C3D file even
    ''' when this item was created from a file with another extension.
    ''' </summary>
    Function C3DExists() As Boolean
        Return File.Exists(Path.Combine(MyFolder, MyName + ExtensionsList(EFileExtensions.C3D)))
    End Function

    Public Property SearchAlsoParentENFFiles() As Boolean
        Get
            Return MySearchAlsoParentENFFiles
        End Get
        Set(ByVal value As Boolean)
            MySearchAlsoParentENFFiles = value
        End Set
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return MyName
        End Get
    End Property
    Public Property Marked() As Boolean
        Get
            Return MyIsMarked
        End Get
        Set(ByVal value As Boolean)
            MyIsMarked = value
        End Set
    End Property
    Public ReadOnly Property Parent() As EclipseItem
        Get
            Return MyParent
        End Get
    End Property
    ''' <summary>
    ''' Uses the ENF SUBJECTS value unchanged, which may be comma-separated. Otherwise it joins the
    ''' C3D subject names, so "A" then "B" gives "A,B", and a C3D with no subjects gives Nothing. If
    ''' neither file applies, it returns the cached MySubjectName.
    ''' </summary>
    Public ReadOnly Property SubjectNames() As String
        Get
            Dim sName As String
            If ENF.Exists Then
                sName = ENF.GetValue("SUBJECTS")
                If Not String.IsNullOrEmpty(sName) Then
                    Return sName
                End If
            End If
            If C3DExists() Then
                Dim i As Integer, sSubject As String = Nothing
                For i = 0 To C3D.SubjectCount - 1
                    ' On the first pass sSubject is Nothing, so no comma is added. Later passes
                    ' append "," before each name.
                    sSubject = If(String.IsNullOrEmpty(sSubject), "", sSubject & ",") & C3D.GetSubject(i).Name
                Next i
                Return sSubject
            End If
            Return MySubjectName
        End Get
    End Property
    ''' <summary>
    ''' Once a non-Nothing value is found it is cached and returned unchanged on later calls. From
    ''' ENF it keeps only the first entry, so "A,B" gives "A". If that leaves nothing, it takes the
    ''' first C3D subject.
    ''' </summary>
    Public ReadOnly Property SubjectName() As String
        Get
            If MySubjectName IsNot Nothing Then
                Return MySubjectName
            End If
            If ENF.Exists Then
                MySubjectName = ENF.GetValue("SUBJECTS")
                If Not String.IsNullOrEmpty(MySubjectName) Then
                    If MySubjectName.Split(","c).Length >= 2 Then
                        MySubjectName = MySubjectName.Split(","c)(0)
                    End If
                End If
            End If
            If String.IsNullOrEmpty(MySubjectName) AndAlso C3DExists() Then
                MySubjectName = C3D.GetSubject(0).Name
            End If
            Return MySubjectName
        End Get
    End Property
    Public ReadOnly Property IsFolder() As Boolean
        Get
            Return MyIsFolder
        End Get
    End Property
    Public ReadOnly Property Folder() As String
        Get
            Return MyFolder
        End Get
    End Property
    ''' <summary>
    ''' The result has no extension, so each side-file class adds its own extension to it.
    ''' </summary>
    Public ReadOnly Property FilePath() As String
        Get
            Return Path.Combine(MyFolder, MyName)
        End Get
    End Property
    Public ReadOnly Property NodeType() As ENodeTypes
        Get
            Return MyType
        End Get
    End Property


    Friend ReadOnly Property C3D() As C3DFile
        Get
            If MyC3D Is Nothing Then
                MyC3D = New C3DFile(FilePath)
            End If
            Return MyC3D
        End Get
    End Property
    Friend ReadOnly Property MP() As MPFile
        Get
            If MyMPFile Is Nothing Then
                ' Passes this item so MPFile can fall back to the subject name when no MP file
                ' exists for this base path.
                MyMPFile = New MPFile(FilePath, Me)
            End If
            Return MyMPFile
        End Get
    End Property
    ''' <summary>
    ''' A subject node gets an empty path, which LoadFile rejects, so its ENF never reports Exists.
    ''' </summary>
    Private Function CreateENF() As ENFFile
        If (MyType = ENodeTypes.ESubject) Then
            MyENFFile = New ENFFile("")
        Else
            MyENFFile = New ENFFile(FilePath)
        End If
        Return MyENFFile
    End Function
    Friend ReadOnly Property ENF() As ENFFile
        Get
            If MyENFFile Is Nothing Then
                Return CreateENF()
            Else
                Return MyENFFile
            End If
        End Get
    End Property

    Public Sub AssignNewParent(ByRef parent As EclipseItem)
        MyParent = parent
    End Sub

    ''' <summary>
    ''' A variable that is not in the list is ignored. A variable that appears twice fills only its
    ''' first slot.
    ''' </summary>
    Public Sub AddResult(ByRef variable As String, ByRef result As SType)
        Dim i As Integer
        i = MySearchVariables.IndexOf(variable)
        If i >= 0 Then
            MyResults(i) = result
        End If
    End Sub
    ''' <summary>
    ''' Handles three cases. An existing file strips two extensions, so "a.b.c" gives name "a", and
    ''' takes its type from the extension. An existing directory keeps its last segment and is
    ''' flagged as a folder. A path that does not exist keeps its full file name, extension
    ''' included.
    ''' </summary>
    Public Sub New(ByRef FileOrFolderPath As String, ByRef parent As EclipseItem, ByRef SearchVariables As List(Of String))
        MyParent = parent
        MySearchVariables = SearchVariables
        ' Count - 1 as the upper bound gives exactly one slot per variable. An empty list gives a
        ' zero-length array.
        ReDim MyResults(MySearchVariables.Count - 1)

        If Not File.Exists(FileOrFolderPath) Then
            If Directory.Exists(FileOrFolderPath) Then
                MyFolder = FileOrFolderPath
                MyName = Path.GetFileName(MyFolder)
                MyIsFolder = True
            Else
                MyFolder = Path.GetDirectoryName(FileOrFolderPath)
                MyName = Path.GetFileName(FileOrFolderPath)
            End If
        Else
            MyFolder = Path.GetDirectoryName(FileOrFolderPath)
            MyName = Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(FileOrFolderPath))
            MyExtensions.Add(Path.GetExtension(FileOrFolderPath))
            ' The extension's position in ExtensionsList selects the entry at the same position in
            ' ExtensionsToTypeMap.
            Dim iFound As Integer = Array.IndexOf(ExtensionsList, MyExtensions.Item(0))
            MyType = ExtensionsToTypeMap(iFound)
        End If
        ' Folders, paths that do not exist, and files mapped to the unknown type all get their
        ' type resolved here.
        If MyType = ENodeTypes.EUnknownNode Then
            SetNodeType()
        End If
    End Sub
    ''' <summary>
    ''' Looks in the node's folder for "&lt;name&gt;.*&lt;ENF extension&gt;" files. From each one it
    ''' takes the middle token, so "P1.X" plus the ENF extension gives "X". It first matches that
    ''' token against Preferences.NodeTypes, and if that fails it matches the file's TYPE value
    ''' against StereoTypeStrings. The first match across all files sets the type. With no ENF
    ''' files, the first recognized extension sets it.
    ''' </summary>
    Private Sub SetNodeType()
        Dim foundFiles() As FileData = FastDirectoryEnumerator.GetFiles(MyFolder, MyName & ".*" & ExtensionsList(EFileExtensions.ENF), SearchOption.TopDirectoryOnly)
        Dim i As Integer, sType As String, MyENF As ENFFile
        If foundFiles.Length > 0 Then
            For i = 0 To foundFiles.Length - 1
                sType = Path.GetExtension(Path.GetFileNameWithoutExtension(foundFiles(i).Name))
                If Not String.IsNullOrEmpty(sType) Then
                    ' Path.GetExtension keeps the leading dot, so ".X" becomes "X" before it is
                    ' compared.
                    If sType.Chars(0) = "."c Then
                        sType = sType.Substring(1)
                    End If
                    Dim j As Integer
                    For j = 0 To Preferences.NodeTypes.Count - 1
                        If Preferences.NodeTypes.Item(j).IsType(sType) Then
                            ' The position j in Preferences.NodeTypes becomes the ENodeTypes value
                            ' directly.
                            MyType = j
                            Exit Sub
                        End If
                    Next j
                    MyENF = New ENFFile(foundFiles(i).Path)
                    sType = MyENF.GetValue("TYPE")
                    For j = 0 To StereoTypeStrings.Length - 1
                        If Not String.IsNullOrEmpty(sType) AndAlso sType = StereoTypeStrings(j) Then
                            ' Again the position in StereoTypeStrings becomes the ENodeTypes
                            ' value.
                            MyType = j
                            Exit Sub
                        End If
                    Next j
                End If
            Next i
        Else
            Dim sExt As String, iExt As Integer
            For Each sExt In MyExtensions
                iExt = Array.IndexOf(ExtensionsList, sExt)
                If iExt >= 0 Then
                    MyType = ExtensionsToTypeMap(iExt)
                    Exit For
                End If
            Next sExt
        End If
    End Sub
    Public Sub AddExtension(ByVal ext As String)
        MyExtensions.Add(ext)
    End Sub
    ''' <summary>
    ''' Only drops the cached side files. A later access to C3D, MP or ENF reads them again from
    ''' disk.
    ''' </summary>
    Public Sub Dispose()
        MyC3D = Nothing
        MyMPFile = Nothing
        MyENFFile = Nothing
    End Sub
    ''' <summary>
    ''' Another EclipseItem is equal only if it is the same instance. A string is compared by base
    ''' name after stripping two extensions, so "a.b.c" equals an item named "a". This string form
    ''' is what lets an array lookup by file path find an existing item.
    ''' </summary>
    Public Overloads Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is EclipseItem Then
            Return obj Is Me
        End If
        If TypeOf obj Is String Then
            Dim sName As String = obj
            ' A subject-extension string never matches a non-subject item. Likewise a
            ' trial-extension string never matches a non-trial item.
            If Array.IndexOf(SubjectExtensionList, Path.GetExtension(sName)) >= 0 AndAlso Me.MyType <> ENodeTypes.ESubject Then
                Return False
            End If
            If Array.IndexOf(TrialExtensionList, Path.GetExtension(sName)) >= 0 AndAlso Me.MyType <> ENodeTypes.ETrial Then
                Return False
            End If
            sName = Path.GetFileNameWithoutExtension(Path.GetFileNameWithoutExtension(sName))
            Return sName = MyName
        End If
        Return False
    End Function
    Public Overloads Overrides Function ToString() As String
        Return FilePath
    End Function

    ''' <summary>
    ''' Prop0 to Prop9 return the result slot at their position, or "" when the scheme has fewer
    ''' variables. A slot in range that AddResult never filled returns the array's default value.
    ''' </summary>
    Public ReadOnly Property Prop0() As Object
        Get
            If MyResults.Length >= 1 Then
                Return MyResults(0)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop1() As Object
        Get
            If MyResults.Length >= 2 Then
                Return MyResults(1)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop2() As Object
        Get
            If MyResults.Length >= 3 Then
                Return MyResults(2)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop3() As Object
        Get
            If MyResults.Length >= 4 Then
                Return MyResults(3)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop4() As Object
        Get
            If MyResults.Length >= 5 Then
                Return MyResults(4)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop5() As Object
        Get
            If MyResults.Length >= 6 Then
                Return MyResults(5)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop6() As Object
        Get
            If MyResults.Length >= 7 Then
                Return MyResults(6)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop7() As Object
        Get
            If MyResults.Length >= 8 Then
                Return MyResults(7)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop8() As Object
        Get
            If MyResults.Length >= 9 Then
                Return MyResults(8)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property Prop9() As Object
        Get
            If MyResults.Length >= 10 Then
                Return MyResults(9)
            End If
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Returns this node's name if it has this type, or else the nearest matching ancestor's name.
    ''' It returns "" when no node up the chain matches.
    ''' </summary>
    Public ReadOnly Property EPatientClassification() As Object
        Get
            If MyType = ENodeTypes.EPatientClassification Then
                Return MyName
            End If
            If MyParent IsNot Nothing Then
                Return MyParent.EPatientClassification
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property EPatient() As Object
        Get
            If MyType = ENodeTypes.EPatient Then
                Return MyName
            End If
            If MyParent IsNot Nothing Then
                Return MyParent.EPatient
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property ESession() As Object
        Get
            If MyType = ENodeTypes.ESession Then
                Return MyName
            End If
            If MyParent IsNot Nothing Then
                Return MyParent.ESession
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property ETrial() As Object
        Get
            If MyType = ENodeTypes.ETrial Then
                Return MyName
            End If
            If MyParent IsNot Nothing Then
                Return MyParent.ETrial
            End If
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' A trial answers with its own SubjectNames, from ENF or C3D, instead of asking its parents.
    ''' </summary>
    Public ReadOnly Property ESubject() As Object
        Get
            If MyType = ENodeTypes.ESubject Then
                Return MyName
            End If
            If MyType = ENodeTypes.ETrial Then
                Return SubjectNames
            End If
            If MyParent IsNot Nothing Then
                Return MyParent.ESubject
            End If
            Return ""
        End Get
    End Property
End Class
