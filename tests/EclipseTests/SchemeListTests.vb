Imports System.IO
Imports GlobalUtilities

Public Class SchemeListTests
    <Fact>
    Public Sub Placeholder()
        Assert.Equal("YES", "YES")
    End Sub
End Class
