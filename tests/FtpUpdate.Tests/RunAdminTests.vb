''' <summary>RunAdmin run as its users run it (mono RunAdmin.exe [1]), with the installutil stand-in laid in its folder.</summary>
Public Class RunAdminTests
    ''' <summary>A work folder holding the installutil stand-in.</summary>
    Private Shared Function LaidFolder() As String
        Dim work As String = NewWorkFolder()
        LayInstallUtil(work)
        Return work
    End Function

    ''' <summary>A process named sql_savedata (a copy of sleep), as RunAdmin finds it by name.</summary>
    Private Shared Function StartNamed(work As String, name As String) As Process
        File.Copy("/bin/sleep", Path.Combine(work, name))
        Return Process.Start(Path.Combine(work, name), "60")
    End Function

    ''' <summary>Runs RunAdmin in the work folder and returns what installutil was asked.</summary>
    Private Shared Function RunAdmin(work As String, args As String) As String
        Dim info As New ProcessStartInfo("mono", Path.Combine(BuildFolder("RunAdmin"), "RunAdmin.exe") & args) With {
            .WorkingDirectory = work, .UseShellExecute = False}
        Using p As Process = Process.Start(info)
            Assert.True(p.WaitForExit(30000))
            Assert.Equal(0, p.ExitCode)
        End Using
        Dim log As String = Path.Combine(work, "installutil.log")
        For i As Integer = 1 To 50
            If File.Exists(log) Then Return File.ReadAllText(log).Trim()
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    <Fact>
    Public Sub NoArgumentUninstallsTheServiceAndEndsSoldeVanAndSqlSavedata()
        Dim work As String = LaidFolder()
        Dim target As Process = StartNamed(work, "sql_savedata")
        Dim other As Process = StartNamed(work, "sql_savedata2")
        ' SoldeVan as built to run under its own name (the native bundle beside SoldeVan.exe).
        Dim soldeVan As Process = Process.Start(New ProcessStartInfo(Path.Combine(BuildFolder("SoldeVan"), "SoldeVan")) With {
            .WorkingDirectory = BuildFolder("SoldeVan"), .UseShellExecute = False})
        Try
            Threading.Thread.Sleep(3000)
            Assert.False(soldeVan.HasExited)
            Assert.Equal("/u D:\stk\first_service.exe", RunAdmin(work, ""))
            Assert.True(target.WaitForExit(5000))
            Assert.True(soldeVan.WaitForExit(5000))
            Assert.False(other.HasExited)
        Finally
            If Not target.HasExited Then target.Kill()
            If Not soldeVan.HasExited Then soldeVan.Kill()
            other.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ArgumentOneInstallsTheServiceAndEndsNothing()
        Dim work As String = LaidFolder()
        Dim target As Process = StartNamed(work, "sql_savedata")
        Try
            Assert.Equal("D:\stk\first_service.exe", RunAdmin(work, " 1"))
            Assert.False(target.HasExited)
        Finally
            target.Kill()
        End Try
    End Sub
End Class
