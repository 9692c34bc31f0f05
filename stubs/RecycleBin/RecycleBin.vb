' Stand-in for the recycle bin of My.Computer.FileSystem, compiled into the Browser's own My
' namespace. Mono has no recycle bin: a file or folder sent to it goes to the user's freedesktop
' trash ($XDG_DATA_HOME/Trash, else ~/.local/share/Trash), with its .trashinfo record, as the
' recycle bin would take it. Every other member hands on to the VB runtime's FileSystemProxy.
Imports System.Collections.ObjectModel
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Namespace My

    Partial Friend Class MyComputer
        Private ReadOnly MyRecyclingFileSystem As New RecyclingFileSystem()

        Public Shadows ReadOnly Property FileSystem As RecyclingFileSystem
            Get
                Return MyRecyclingFileSystem
            End Get
        End Property
    End Class

    Friend Class RecyclingFileSystem
        Private ReadOnly Proxy As MyServices.FileSystemProxy = New Devices.ServerComputer().FileSystem

        Public ReadOnly Property Drives As ReadOnlyCollection(Of DriveInfo)
            Get
                Return Proxy.Drives
            End Get
        End Property

        Public ReadOnly Property SpecialDirectories As MyServices.SpecialDirectoriesProxy
            Get
                Return Proxy.SpecialDirectories
            End Get
        End Property

        Public Function GetDirectoryInfo(ByVal directory As String) As DirectoryInfo
            Return Proxy.GetDirectoryInfo(directory)
        End Function

        Public Sub CopyFile(ByVal source As String, ByVal destination As String, Optional ByVal overwrite As Boolean = False)
            Proxy.CopyFile(source, destination, overwrite)
        End Sub

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            ' When recycling, showUI is ignored and no dialog appears, unlike the VB runtime's
            ' DeleteFile; the path may also name a folder here, which that method would reject as
            ' a missing file.
            If recycle = RecycleOption.SendToRecycleBin Then
                MoveToTrash(file)
            Else
                Proxy.DeleteFile(file, showUI, recycle)
            End If
        End Sub

        Public Sub DeleteDirectory(ByVal directory As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            If recycle = RecycleOption.SendToRecycleBin Then
                MoveToTrash(directory)
            Else
                Proxy.DeleteDirectory(directory, showUI, recycle)
            End If
        End Sub

        ' Moves the file or folder to Trash/files under a free name and writes Trash/info/<name>.trashinfo
        Private Shared Sub MoveToTrash(ByVal target As String)
            Dim fullPath As String = Path.GetFullPath(target)
            ' A missing folder gives FileNotFoundException here, where the VB runtime's
            ' DeleteDirectory throws DirectoryNotFoundException.
            If Not IO.File.Exists(fullPath) AndAlso Not IO.Directory.Exists(fullPath) Then
                Throw New FileNotFoundException("Could not find " & target, target)
            End If
            Dim dataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
            If String.IsNullOrEmpty(dataHome) Then
                dataHome = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".local", "share")
            End If
            Dim trash As String = Path.Combine(dataHome, "Trash")
            IO.Directory.CreateDirectory(Path.Combine(trash, "files"))
            IO.Directory.CreateDirectory(Path.Combine(trash, "info"))
            Dim name As String = Path.GetFileName(fullPath.TrimEnd(Path.DirectorySeparatorChar))
            Dim trashName As String = name
            Dim n As Integer = 1
            While IO.File.Exists(Path.Combine(trash, "info", trashName & ".trashinfo"))
                n += 1
                trashName = Path.GetFileNameWithoutExtension(name) & "." & n & Path.GetExtension(name)
            End While
            IO.File.WriteAllText(Path.Combine(trash, "info", trashName & ".trashinfo"),
                "[Trash Info]" & vbLf & "Path=" & New Uri(fullPath).AbsolutePath & vbLf &
                "DeletionDate=" & Date.Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
            If IO.Directory.Exists(fullPath) Then
                IO.Directory.Move(fullPath, Path.Combine(trash, "files", trashName))
            Else
                IO.File.Move(fullPath, Path.Combine(trash, "files", trashName))
            End If
        End Sub
    End Class

End Namespace
