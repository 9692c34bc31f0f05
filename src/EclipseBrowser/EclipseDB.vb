''' <summary>
''' Holds one database file path. It displays as the file name without folder or extension, and
''' equals another EclipseDB only when both hold the same path string.
''' </summary>
Public Class EclipseDB
    Public MyFilepath As String = ""
    Public Overrides Function ToString() As String
        Return System.IO.Path.GetFileNameWithoutExtension(MyFilepath)
    End Function
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf (obj) IsNot EclipseDB OrElse DirectCast(obj, EclipseDB).MyFilepath <> MyFilepath Then
            Return False
        End If
        Return True
    End Function
    Public Sub New(ByVal path As String)
        MyFilepath = path
    End Sub
End Class
