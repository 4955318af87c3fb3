''' <summary>
''' What the test command (tests/run) starts for the tests: the FTP stand-in's folders, the work folder.
''' </summary>
Public Module TestHosts
    ''' <summary>The FTP stand-in's root: each account's home is a folder of it named by the user.</summary>
    Public ReadOnly Property FtpRoot As String
        Get
            Return Environment.GetEnvironmentVariable("FTP_ROOT")
        End Get
    End Property

    ''' <summary>The home folder of an account on the FTP stand-in, with an optional sub folder, made when missing.</summary>
    Public Function FtpHome(user As String, Optional subFolder As String = "") As String
        Dim path As String = IO.Path.Combine(FtpRoot, user, subFolder)
        IO.Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>A new empty folder for one test.</summary>
    Public Function NewWorkFolder() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "suite-test-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>Lays the installutil stand-in in the folder work, as Mono's Shell runs
    ''' C:\Windows\Microsoft.NET\Framework\v4.0.30319\installutil.exe: it looks for the file of the
    ''' literal name (laid by cp, as MONO_IOMAP maps it in this process) and runs the path with / for \.</summary>
    Public Sub LayInstallUtil(work As String)
        Const installUtil As String = "C:\Windows\Microsoft.NET\Framework\v4.0.30319\installutil.exe"
        Dim stub As String = IO.Path.Combine(Environment.GetEnvironmentVariable("SUITE_ROOT"), "stubs", "installutil", "installutil.sh")
        Dim nested As String = IO.Path.Combine(work, installUtil.Replace("\", "/"))
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(nested))
        IO.File.Copy(stub, nested)
        Process.Start("cp", "-p " & stub & " '" & IO.Path.Combine(work, installUtil) & "'").WaitForExit()
    End Sub

    ''' <summary>The folder that holds the built parts and stand-ins (build/NAME).</summary>
    Public Function BuildFolder(name As String) As String
        Return IO.Path.Combine(Environment.GetEnvironmentVariable("SUITE_ROOT"), "build", name)
    End Function
End Module
