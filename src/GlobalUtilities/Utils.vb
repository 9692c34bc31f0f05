Imports System.IO

''' <summary>
''' Folder layout and the readers of XML attribute values shared by the schemes and the browser.
''' </summary>
Public Module Utils

    ' When True, schemes live under the public documents folder instead of the program data folder
    Public UsePublicDataFoldersInsteadOfProgramData As Boolean = False
    ' Folder names below the common folders: <common>\<ManufacturerDirectory>\<ApplicationDirectory>
    Public ApplicationDirectory As String = ""
    Public ManufacturerDirectory As String = ""

    ' Name of the default scheme
    Public ReadOnly Property DefaultName As String
        Get
            Return My.Resources.DefaultString
        End Get
    End Property

    ' e.g. CommonApplicationData\Valnebex\Eclipse
    Public Function GetProgramDataFolder() As String
        Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Return Path.Combine(sPath, ManufacturerDirectory, ApplicationDirectory)
    End Function

    ' e.g. PublicDocuments\Valnebex, and PublicDocuments\Valnebex\Eclipse with the application folder;
    ' the folder is made if it does not exist yet
    Public Function GetPublicDocumentsFolder(ByVal bWithApplicationDirectory As Boolean) As String
        Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
        If String.IsNullOrEmpty(sPath) Then
            ' No public documents folder on this system: use the user's documents
            sPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
        sPath = Path.Combine(sPath, ManufacturerDirectory)
        If bWithApplicationDirectory Then
            sPath = Path.Combine(sPath, ApplicationDirectory)
        End If
        ' Callers save their settings files straight into it
        Directory.CreateDirectory(sPath)
        Return sPath
    End Function

    Public Function GetNamesFromList(ByVal list As ArrayList) As String()
        Dim names As New List(Of String)
        For Each item As Object In list
            names.Add(item.ToString())
        Next
        Return names.ToArray()
    End Function

    Public Function GetString(ByVal s As String, ByVal defaultValue As String) As String
        Return If(String.IsNullOrEmpty(s), defaultValue, s)
    End Function

    Public Function GetInteger(ByVal s As String, ByVal defaultValue As Integer) As Integer
        Dim i As Integer
        If Integer.TryParse(s, i) Then Return i
        Return defaultValue
    End Function

    Public Function GetBoolean(ByVal s As String, ByVal defaultValue As Boolean) As Boolean
        If String.IsNullOrEmpty(s) Then Return defaultValue
        Select Case s.Trim().ToUpperInvariant()
            Case "YES", "TRUE", "1" : Return True
            Case "NO", "FALSE", "0" : Return False
        End Select
        Return defaultValue
    End Function

    Public Function GetEnum(ByVal s As String, ByVal enumType As Type, ByVal defaultValue As Object) As Object
        If Not String.IsNullOrEmpty(s) Then
            Try
                Return [Enum].Parse(enumType, s, True)
            Catch ex As ArgumentException
            End Try
        End If
        Return defaultValue
    End Function

End Module
