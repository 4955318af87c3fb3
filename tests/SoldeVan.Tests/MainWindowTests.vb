Public Class MainWindowTests
    ''' <summary>mono SoldeVan.exe brings up its main window, titled SoldeVan.</summary>
    <Fact>
    Public Sub ProgramStartsAndItsWindowComesUp()
        Dim app As Process = Process.Start(New ProcessStartInfo("mono", "SoldeVan.exe") With {
            .WorkingDirectory = BuildFolder("SoldeVan"), .UseShellExecute = False})
        Try
            Dim window As String = ""
            For i As Integer = 1 To 60
                Dim search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --name ^SoldeVan$") With {
                    .UseShellExecute = False, .RedirectStandardOutput = True})
                window = search.StandardOutput.ReadToEnd().Trim()
                search.WaitForExit()
                If window <> "" OrElse app.HasExited Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Assert.False(app.HasExited, "SoldeVan ended before its window came up")
            Assert.NotEqual("", window)
        Finally
            If Not app.HasExited Then app.Kill()
        End Try
    End Sub
End Class
