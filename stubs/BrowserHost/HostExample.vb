' Host example: a plain stand-in for the capture or report program that places the Eclipse Browser
' in its window and drives it. It does the host's part and no more.
' Usage: mono BrowserHost.exe [NEXUS|Polygon|proCalc] [database folder]
Module HostExample

    Sub Main(ByVal args As String())
        Dim hostName As String = If(args.Length > 0, args(0), "proCalc")
        Application.EnableVisualStyles()
        Dim form As New Form With {.Text = "Eclipse Browser - " & hostName, .Width = 1100, .Height = 700}
        Dim browser As New EclipseBrowser.Browser With {.Dock = DockStyle.Fill}
        form.Controls.Add(browser)

        AddHandler browser.NewActiveNode, Sub(id, stereotype, path) Report("NewActiveNode", id, stereotype, path)
        AddHandler browser.NewSelectedNode, Sub() Report("NewSelectedNode")
        AddHandler browser.EditNode, Sub(stereotype, id) Report("EditNode", stereotype, id)
        AddHandler browser.EditFile, Sub(stereotype, id, path) Report("EditFile", stereotype, id, path)
        AddHandler browser.UnhandledKeyPress, Sub(key) Report("UnhandledKeyPress", key)

        Try
            browser.SetHostApp(hostName)
        Catch ex As Exception
            ' The registry watcher of NEXUS and Polygon needs WMI, which this system may not have
            Report("SetHostApp failed", hostName, ex.Message)
        End Try
        If args.Length > 1 Then
            AddHandler form.Shown, Sub() Report("OpenDatabaseFile", args(1), browser.OpenDatabaseFile(args(1)))
        End If
        Application.Run(form)
    End Sub

    Private Sub Report(ByVal name As String, ByVal ParamArray values As Object())
        Console.WriteLine(name & " " & String.Join(" | ", values))
    End Sub

End Module
