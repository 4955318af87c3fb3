Imports System.Text.RegularExpressions
Imports FtpUpdate

''' <summary>UpdateClient's jobs against the FTP stand-in, each test with its own file names.</summary>
Public Class UpdateClientTests
    Private Const Server As String = "ftp://updates.example"
    Private Const User As String = "update.user@updates.example"
    Private Const Pass As String = "<update-password>"
    Private ReadOnly client As New UpdateClient
    Private ReadOnly tag As String = "fu" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly work As String = NewWorkFolder() & "/"

    Shared Sub New()
        ' get_updateL's server is this machine. Mono reads a library's settings from the entry program's
        ' .config (a host program's RunAdmin.exe.config-like file), and xunit's test domain has no entry
        ' program, so the test hands the setting in.
        Dim settings As Object = GetType(UpdateClient).Assembly.GetType("FtpUpdate.My.MySettings").GetProperty("Default").GetValue(Nothing)
        settings("UpdateLServer") = "127.0.0.1"
    End Sub

    Private Shared Function PutFile(user As String, name As String, Optional subFolder As String = "") As String
        Dim file As String = Path.Combine(FtpHome(user, subFolder), name)
        IO.File.WriteAllText(file, "data of " & name)
        Return file
    End Function

    ''' <summary>Writes the installed update's date into UpdateN.TAM, one my_date record, as the updater does.</summary>
    Private Sub WriteTam(prg As Integer, installed As Date)
        Dim rec As UpdateClient.my_date
        rec.xd = installed
        Dim f As Integer = FreeFile()
        FileOpen(f, work & "Update" & prg & ".TAM", OpenMode.Random, , , Len(rec))
        FilePut(f, rec, 1)
        FileClose(f)
    End Sub

    <Fact>
    Public Sub UploadsPutTheFileOnTheServer()
        Dim local As String = work & tag & "b.txt"
        File.WriteAllText(local, "upload")
        Assert.Equal("ok", client.FtpUploadFile(local, Server & "/" & tag & "a.txt", User, Pass))
        Assert.True(client.uploadFileUsingFTP(Server, local, "", User, Pass))
        Assert.Equal("upload", File.ReadAllText(Path.Combine(FtpHome(User), tag & "a.txt")))
        Assert.Equal("upload", File.ReadAllText(Path.Combine(FtpHome(User), tag & "b.txt")))
    End Sub

    <Fact>
    Public Sub GetFileTellsWhetherTheFileIsInTheFolder()
        PutFile(User, tag & ".dat")
        Assert.True(client.get_file(Server, User, Pass, "", "", tag & ".dat"))
        Assert.False(client.get_file(Server, User, Pass, "", "", tag & "x.dat"))
        Assert.False(client.get_file(Server, User, "wrong", "", "", tag & ".dat"))
    End Sub

    <Fact>
    Public Sub GetUpdateGivesTheNewestUpdateAndMarksAnInstalledOne()
        PutFile(User, tag & "-2026-11-02-08-15.rar")
        PutFile(User, tag & "-2026-12-10-09-30.rar")
        Assert.Equal(tag & "-2026-12-10-09-30.rar", client.get_update(tag & "-", work, 1))
        WriteTam(1, #12/10/2026 10:00#)
        Assert.Equal("XXX" & tag & "-2026-12-10-09-30.rar", client.get_update(tag & "-", work, 1))
        ' A prefix that no file has brings no name from the call before.
        Assert.Equal("XXX", client.get_update("no" & tag & "-", work, 1))
    End Sub

    <Fact>
    Public Sub GetUpdateLReadsTheLanServerOfTheSetting()
        PutFile("backup.user@backup.example", tag & "-2026-12-10-09-30.rar", "Updates")
        Assert.Equal(tag & "-2026-12-10-09-30.rar", client.get_updateL(tag & "-", work, 2))
        WriteTam(2, #12/11/2026#)
        Assert.Equal("XXX" & tag & "-2026-12-10-09-30.rar", client.get_updateL(tag & "-", work, 2))
    End Sub

    <Fact>
    Public Sub DownloadsBringTheFilesIntoTheFolder()
        For i As Integer = 1 To 5
            PutFile(User, tag & i & ".upd")
        Next
        PutFile(User, tag & "6.sec")
        Assert.True(client.down_sec(tag & "1.upd", work, User, Pass))
        Assert.True(client.down_file(Server, tag & "2.upd", work, User, Pass))
        Assert.True(client.down_updl(tag & "3.upd", work, Server, User, Pass))
        Assert.True(client.down_upd(tag & "4.upd", work))
        Assert.True(client.down_updatep(tag & "5.upd", work))
        Assert.True(client.get_sec(tag, work, 1, User, Pass))
        For Each name As String In {"1.upd", "2.upd", "3.upd", "4.upd", "5.upd", "6.sec"}
            Assert.Equal("data of " & tag & name, File.ReadAllText(work & tag & name))
        Next
    End Sub

    <Fact>
    Public Sub DownloadsOfAMissingFileOrIntoAMissingFolderFail()
        Assert.False(client.down_updl(tag & ".upd", work, Server, User, Pass))
        Assert.False(client.down_upd(tag & ".upd", work))
        PutFile(User, tag & ".sec")
        Assert.False(client.get_sec(tag, work & "none/", 1, User, Pass))
    End Sub

    <Fact>
    Public Sub DownloadsRefuseANameThatIsNotAPlainFileName()
        ' Both the server's and the local sub folder exist, so only the name check stops the download.
        PutFile(User, tag & ".upd", tag)
        Dim name As String = tag & "/" & tag & ".upd"
        Directory.CreateDirectory(work & tag)
        Assert.False(client.down_sec(name, work, User, Pass))
        Assert.False(client.down_file(Server, name, work, User, Pass))
        Assert.False(client.down_updl(name, work, Server, User, Pass))
        Assert.False(client.down_upd(name, work))
        Assert.False(client.down_updatep(name, work))
        Assert.Empty(Directory.GetFiles(work, "*", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub RenameAndDeleteChangeTheServerFolder()
        Dim home As String = FtpHome("activation.user@updates.example")
        PutFile("activation.user@updates.example", tag & ".old")
        Assert.True(client.RenameFileOnServer(Server & "/", tag & ".old", tag & ".new"))
        Assert.False(File.Exists(Path.Combine(home, tag & ".old")))
        Assert.True(client.DeleteFileOnServer(Server & "/", tag & ".new"))
        Assert.False(File.Exists(Path.Combine(home, tag & ".new")))
        Assert.False(client.RenameFileOnServer(Server & "/", tag & ".old", tag & ".new"))
        Assert.False(client.DeleteFileOnServer(Server & "/", tag & ".new"))
        Dim other As String = PutFile(User, tag & ".del")
        client.deletefile(Server & "/" & tag & ".del", Pass, User)
        Assert.False(File.Exists(other))
    End Sub

    <Fact>
    Public Sub MacAddressesAreDashedAddressesOfThisMachine()
        Dim macs = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().Select(Function(n) n.GetPhysicalAddress().ToString())
        For Each mac As String In {client.GetMAC(), client.GetMACup()}
            Assert.Matches("^([0-9A-F]{2}-){5}[0-9A-F]{2}$", mac)
            Assert.Contains(mac.Replace("-", ""), macs)
        Next
    End Sub

    <Fact>
    Public Sub ActivationCheckRefuses()
        ' The activation server refuses even a name that lies in its folder.
        Dim name As String = client.GetMACup() & "=[Not Present]=BFEBFBFF00020655=01"
        PutFile("activation.user@updates.example", name)
        Assert.True(String.IsNullOrEmpty(client.get_tmp_act(name)))
        Dim passed As Boolean
        Try
            passed = client.chk_act(work)
        Catch ex As Exception
            passed = False
        End Try
        Assert.False(passed)
    End Sub
End Class
