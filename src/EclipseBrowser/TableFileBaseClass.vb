' Loads "key=value" text files into a hashtable. A table that holds at least one pair reports
' Exists. ENFFile looks for "<base>.*<extension>" before falling back to a plain extension change.
' MPFile first tries the item's own base path and then a file named after the item's subject in
' the same folder. Both loads fill the same table.
Imports System.IO
Imports FastDirectorySearch


Friend Class TableFileBaseClass
    Protected MyTable As New Hashtable
    Protected Sub New()

    End Sub
    ''' <summary>
    ''' Returns Nothing for a missing key. Hashtable keys match case-sensitively by default.
    ''' </summary>
    Public Function GetValue(ByVal Key As String) As String
        If MyTable.Item(Key) IsNot Nothing Then
            Return MyTable.Item(Key).ToString
        End If
        Return Nothing
    End Function
    Public Overridable Function GetFileName(ByVal FilePath As String, ByVal Extension As String) As String
        Return System.IO.Path.ChangeExtension(FilePath, Extension)
    End Function
    ''' <summary>
    ''' Keeps only lines that split on "=" into exactly two parts, so "a=b=c" is skipped. The first
    ''' occurrence of a key wins, and keys and values are trimmed. Any exception, an empty path or a
    ''' missing file gives False. The table is never cleared, so a second load adds to earlier
    ''' pairs.
    ''' </summary>
    Protected Function LoadFile(ByVal FilePath As String, ByVal Extension As String) As Boolean
        Try
            If String.IsNullOrEmpty(FilePath) Then
                Return False
            Else
                FilePath = GetFileName(FilePath, Extension)
                If File.Exists(FilePath) Then
                    Using MyStream As StreamReader = File.OpenText(FilePath)
                    Dim sLine As String, sValues() As String
                    Do Until MyStream.EndOfStream
                        sLine = MyStream.ReadLine
                        sValues = sLine.Split("="c)
                        If sValues.Length = 2 Then
                            If Not MyTable.ContainsKey(sValues(0).Trim) Then
                                MyTable.Add(sValues(0).Trim, sValues(1).Trim)
                            End If
                        End If
                    Loop
                    End Using
                    Return MyTable.Count > 0
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public ReadOnly Property Exists() As Boolean
        Get
            Return MyTable.Count > 0
        End Get
    End Property
End Class

Friend Class ENFFile
    Inherits TableFileBaseClass
    Public Sub New(ByVal FilePath As String)
        LoadFile(FilePath, ExtensionsList(EFileExtensions.ENF))
    End Sub
    Public Overrides Function GetFileName(ByVal FilePath As String, ByVal Extension As String) As String
        ' Returns the first file in the folder matching "<name>.*<extension>". Only when none
        ' exists does it use the plain extension change.
        For Each file As FileData In FastDirectoryEnumerator.EnumerateFiles(Path.GetDirectoryName(FilePath), Path.GetFileName(FilePath) & ".*" & Extension)
            Return file.Path
        Next
        Return MyBase.GetFileName(FilePath, Extension)
    End Function
End Class

Friend Class MPFile
    Inherits TableFileBaseClass
    Private MySubjectName As String = ""
    Public ReadOnly Property SubjectName() As String
        Get
            Return MySubjectName
        End Get
    End Property
    ''' <summary>
    ''' If nothing loads from the item's own path, it tries "&lt;folder&gt;\&lt;subject&gt;" with
    ''' the MP extension. The subject name is kept only if that second load adds pairs.
    ''' </summary>
    Public Sub New(ByVal FilePath As String, ByRef item As EclipseItem)
        Dim bRes As Boolean = True
        If Not LoadFile(FilePath, ExtensionsList(EFileExtensions.MP)) Then
            MySubjectName = item.SubjectName
            bRes = (Not String.IsNullOrEmpty(MySubjectName)) AndAlso LoadFile(Path.Combine(Path.GetDirectoryName(FilePath), MySubjectName), ExtensionsList(EFileExtensions.MP))
        End If
        If Not bRes Then
            MySubjectName = ""
        End If
    End Sub
End Class
