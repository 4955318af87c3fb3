Imports System.Net.NetworkInformation
Imports System.Windows.Forms
Imports FtpTools

''' <summary>FtpClient's jobs against the FTP and SMTP stand-ins that tests/run starts.</summary>
Public Class FtpClientTests
    Const User As String = "updates@files.example", Pass As String = "<UPDATE_PASSWORD>", Url As String = "ftp://files.example/"
    Const LanUser As String = "backup@lan-server.example", LanPass As String = "<BACKUP_FTP_PASSWORD>"
    Const ActUser As String = "activation@files.example", ActPass As String = "<ACTIVATION_PASSWORD>"
    ReadOnly Tag As String = "ftt" & Guid.NewGuid().ToString("N").Substring(0, 10)
    ReadOnly Client As New FtpClient

    Shared Sub New()
        ' Mono's settings provider reads the entry assembly's .config and the test runner's domain has
        ' no entry assembly: this project's App.config values are handed on to FtpTools' settings.
        Dim settings = CType(GetType(FtpClient).Assembly.GetType("FtpTools.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.SettingsBase)
        Dim section = CType(Configuration.ConfigurationManager.GetSection("applicationSettings/FtpTools.My.MySettings"), Configuration.ClientSettingsSection)
        For Each setting As Configuration.SettingElement In section.Settings
            settings(setting.Name) = setting.Value.ValueXml.InnerText
        Next
    End Sub

    Private Function LocalFile(name As String, text As String) As String
        Dim path As String = IO.Path.Combine(NewWorkFolder(), name)
        File.WriteAllText(path, text)
        Return path
    End Function

    Private Function ServerFile(user As String, name As String, Optional text As String = "data") As String
        Dim path As String = IO.Path.Combine(FtpHome(user), name)
        File.WriteAllText(path, text)
        Return path
    End Function

    ''' <summary>Runs the call, closing each message box it shows; gives the boxes' count.</summary>
    Private Shared Function BoxesShown(call_ As Action) As Integer
        Dim shown As Integer
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                            shown += 1
                                            box.Close()
                                        Next
                                    End Sub
            closer.Start()
            call_()
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub each_upload_puts_the_file_under_the_given_name()
        Dim local As String = LocalFile(Tag & "0.txt", "hello")
        Assert.Equal("ok", Client.FtpUploadFile(local, Url & Tag & "1.txt", User, Pass))
        Assert.True(Client.uploadFileUsingFTP("ftp://files.example", local, "", User, Pass))
        Assert.True(Client.fast_upload(Url, local, Tag & "3.txt", User, Pass))
        Assert.True(Client.fast_uploadf(Url, local, Tag & "4.txt", User, Pass))
        Assert.True(Client.new_upload(Url, local, Tag & "5.txt", User, Pass))
        Assert.True(Client.upload_file(Url, local, Tag & "6", User, Pass, ".txt"))
        For Each i In {0, 1, 3, 4, 5, 6}
            Assert.Equal("hello", File.ReadAllText(Path.Combine(FtpHome(User), Tag & i & ".txt")))
        Next
    End Sub

    <Fact>
    Public Sub uploads_through_a_window_or_with_a_message_report_a_refused_login()
        Dim local As String = LocalFile(Tag & ".txt", "hello")
        Assert.False(Client.new_upload(Url, local, Tag & ".txt", User, "wrong"))
        Assert.False(Client.fast_upload(Url, local, Tag & ".txt", User, "wrong"))
        Dim result As Boolean = True
        Assert.Equal(1, BoxesShown(Sub() result = Client.fast_uploadf(Url, local, Tag & ".txt", User, "wrong")))
        Assert.False(result)
        Assert.False(File.Exists(Path.Combine(FtpHome(User), Tag & ".txt")))
    End Sub

    <Fact>
    Public Sub files_and_folders_are_seen_and_made_on_the_server()
        ServerFile(LanUser, Tag & ".dat")
        Assert.True(Client.get_file("ftp://lan-server.example", LanUser, LanPass, "", "", Tag & ".dat"))
        Assert.False(Client.get_file("ftp://lan-server.example", LanUser, LanPass, "", "", Tag & ".none"))
        Assert.True(Client.get_dir_list("ftp://lan-server.example", LanUser, LanPass))
        Assert.Contains(Tag & ".dat", Client.Dirlist)
        ' The folder server's address is the FolderServer setting, 127.0.0.1 in this project's App.config.
        Assert.False(Client.chk_folder(Tag, LanPass, LanUser, "2121"))
        Client.creat_folder(Tag, LanPass, LanUser, "2121")
        Assert.True(Directory.Exists(Path.Combine(FtpHome(LanUser), Tag)))
        Assert.True(Client.chk_folder(Tag, LanPass, LanUser, "2121"))
    End Sub

    <Fact>
    Public Sub a_refused_listing_is_no_file_and_a_message()
        Assert.False(Client.get_file("ftp://lan-server.example", LanUser, "wrong", "", "", "x"))
        Dim result As Boolean = True
        Assert.Equal(1, BoxesShown(Sub() result = Client.get_dir_list("ftp://lan-server.example", LanUser, "wrong")))
        Assert.False(result)
    End Sub

    Private Shared Sub WriteUpdateDate(folder As String, prg As Integer, value As Date)
        ' UpdateN.TAM holds one my_date record: the date as VB's file functions write it.
        File.WriteAllBytes(Path.Combine(folder, "Update" & prg & ".TAM"), BitConverter.GetBytes(value.ToOADate()))
    End Sub

    <Fact>
    Public Sub the_newest_dated_update_is_picked_and_compared_with_the_local_date()
        ServerFile(User, Tag & "2024-05-17-10-30.rar")
        ServerFile(User, Tag & "2023-11-02-08-15.rar")
        Dim folder As String = NewWorkFolder()
        Assert.Equal(Tag & "2024-05-17-10-30.rar", Client.get_update(Tag, folder, 1))
        WriteUpdateDate(folder, 1, #5/18/2024#)
        Assert.Equal("XXX" & Tag & "2024-05-17-10-30.rar", Client.get_update(Tag, folder, 1))
        WriteUpdateDate(folder, 2, #5/1/2024#)
        Assert.Equal(Tag & "2024-05-17-10-30.rar", Client.get_update(Tag, folder, 2))
        ' The installed update itself (the time its name gives) is not older.
        WriteUpdateDate(folder, 3, #5/17/2024 10:30:00 AM#)
        Assert.Equal("XXX" & Tag & "2024-05-17-10-30.rar", Client.get_update(Tag, folder, 3))
        ' A prefix that no file has brings no name from the call before.
        Assert.Equal("XXX", Client.get_update(Tag & "none", folder, 3))

        ' get_updateL reads the backup server's Updates folder at the UpdatesServer setting.
        FtpHome("backup@backup.example", "Updates")
        ServerFile("backup@backup.example", "Updates/" & Tag & "2025-01-09-12-00.rar")
        Assert.Equal(Tag & "2025-01-09-12-00.rar", Client.get_updateL(Tag, folder, 1))
        Assert.Equal("XXX", Client.get_updateL(Tag & "none", folder, 1))
    End Sub

    <Fact>
    Public Sub each_download_brings_the_file_into_the_folder()
        ServerFile(User, Tag & ".sec", "sec-data")
        Dim folders As New List(Of String)
        For i = 0 To 5
            folders.Add(NewWorkFolder())
        Next
        Assert.True(Client.get_sec(Tag, folders(0), 1, User, Pass))
        Assert.True(Client.down_sec(Tag & ".sec", folders(1) & "/", User, Pass))
        Assert.True(Client.down_file("ftp://files.example", Tag & ".sec", folders(2), User, Pass))
        Assert.True(Client.down_updl(Tag & ".sec", folders(3) & "/", "ftp://files.example", User, Pass))
        Assert.True(Client.down_upd(Tag & ".sec", folders(4) & "/"))
        Assert.True(Client.down_updatep(Url, Path.Combine(folders(5), Tag & ".sec"), Tag & ".sec", User, Pass))
        For Each folder In folders
            Assert.Equal("sec-data", File.ReadAllText(Path.Combine(folder, Tag & ".sec")))
        Next
    End Sub

    <Fact>
    Public Sub a_missing_file_or_folder_is_no_download()
        Dim folder As String = NewWorkFolder()
        Assert.False(Client.get_sec(Tag, folder, 1, User, Pass))
        Assert.False(Client.down_sec(Tag & ".sec", folder & "/", User, Pass))
        Assert.False(Client.down_updatep(Url, Path.Combine(folder, Tag), Tag, User, Pass))
        Assert.False(Client.down_updl(Tag & ".sec", folder & "/", "ftp://files.example", User, Pass))
        Assert.False(Client.down_upd(Tag & ".sec", folder & "/"))
        ServerFile(User, Tag & ".sec")
        Assert.False(Client.get_sec(Tag, Path.Combine(folder, "none"), 1, User, Pass))
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub a_name_that_leaves_the_folder_is_refused()
        ServerFile(User, Tag & ".sec")
        Dim parent As String = NewWorkFolder()
        Dim folder As String = Path.Combine(parent, "in")
        Directory.CreateDirectory(folder)
        Assert.False(Client.down_sec("../" & Tag & ".sec", folder & "/", User, Pass))
        Assert.False(Client.down_file("ftp://files.example/x", "../" & Tag & ".sec", folder, User, Pass))
        Assert.Empty(Directory.GetFiles(parent, "*", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub files_are_renamed_and_deleted_on_the_server()
        Dim home As String = FtpHome(ActUser)
        ServerFile(ActUser, Tag & ".a")
        Assert.True(Client.RenameFileOnServer("ftp://files.example/", Tag & ".a", Tag & ".b"))
        Assert.True(File.Exists(Path.Combine(home, Tag & ".b")) AndAlso Not File.Exists(Path.Combine(home, Tag & ".a")))
        Assert.True(Client.DeleteFileOnServer("ftp://files.example/", Tag & ".b"))
        ServerFile(User, Tag & ".c")
        Client.deletefile(Url & Tag & ".c", Pass, User)
        ServerFile(User, Tag & ".d")
        Assert.True(Client.del_ftp_file("ftp://files.example", User, Pass, Tag & ".d"))
        ServerFile(User, Tag & ".e")
        ServerFile(User, Tag & ".f")
        Assert.Equal(2, Client.get_del_file(Tag, "ftp://files.example", User, Pass))
        Assert.False(File.Exists(Path.Combine(home, Tag & ".b")))
        Assert.Empty(Directory.GetFiles(FtpHome(User), Tag & "*"))
    End Sub

    <Fact>
    Public Sub a_missing_file_is_neither_renamed_nor_deleted()
        Assert.False(Client.RenameFileOnServer("ftp://files.example/", Tag & ".a", Tag & ".b"))
        Assert.False(Client.DeleteFileOnServer("ftp://files.example/", Tag & ".a"))
        Assert.False(Client.del_ftp_file("ftp://files.example", User, Pass, Tag & ".a"))
        Assert.Equal(0, Client.get_del_file(Tag, "ftp://files.example", User, Pass))
    End Sub

    <Fact>
    Public Sub the_network_facts_are_this_machines()
        Dim nics = NetworkInterface.GetAllNetworkInterfaces()
        Dim ethernet = nics.Where(Function(n) n.NetworkInterfaceType = NetworkInterfaceType.Ethernet AndAlso n.GetPhysicalAddress().ToString() <> "")
        Assert.Contains(Client.GetMACAll(), ethernet.SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).Select(Function(a) a.Address.ToString()))
        Dim wireless = nics.FirstOrDefault(Function(n) n.NetworkInterfaceType = NetworkInterfaceType.Wireless80211)
        Assert.Equal(If(wireless Is Nothing, "", Client.st_adrr(wireless.GetPhysicalAddress().ToString())), Client.GetMAC())
        Assert.Equal("00-1A-2B-3C-4D-5E", Client.st_adrr("001A2B3C4D5E"))
        Assert.Equal(1, BoxesShown(Sub() Client.get_mac()))
        Assert.Equal("127.0.0.1", Client.get_ip("files.example"))
        Assert.Equal("Not Found", Client.get_ip("no-such-host.invalid"))
        Assert.Equal("False", Client.GetPrimaryNic("00-00-00-00-00-00"))
    End Sub

    <Fact>
    Public Sub the_adapter_switch_is_recorded_and_a_missing_adapter_is_none()
        Dim record As String = Path.Combine(NewWorkFolder(), "adapters.txt")
        Environment.SetEnvironmentVariable("MANAGEMENT_RECORD", record)
        Assert.True(Client.network_ad_enab(0, False))
        Assert.True(Client.network_ad_enab(0, True))
        Assert.False(Client.network_ad_enab(99, True))
        Assert.Equal({"DeviceID=0 disable", "DeviceID=0 enable"}, File.ReadAllLines(record))
    End Sub

    <Fact>
    Public Sub the_mail_reaches_the_server_with_its_attachment()
        Dim spool As String = Environment.GetEnvironmentVariable("SMTP_SPOOL")
        Dim attachment As String = LocalFile(Tag & ".log", "attached text")
        Assert.True(Client.send_email("Report " & Tag, "support@example.com", "sender@example.com", "secret", "the body", attachment))
        Dim mail As String = Directory.GetFiles(spool, "*.eml").Select(Function(f) File.ReadAllText(f)).Single(Function(m) m.Contains("Report " & Tag))
        Assert.Contains("X-Envelope-To: support@example.com", mail)
        Assert.Contains("X-Envelope-From: sender@example.com", mail)
        Assert.Contains(Tag & ".log", mail)
        Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("attached text")), mail)
    End Sub

    <Fact>
    Public Sub the_activation_check_refuses()
        Dim folder As String = NewWorkFolder() & "/"
        File.WriteAllBytes(folder & "bian3.FIL", BitConverter.GetBytes(0S)) ' an installed program's number
        Assert.False(Client.chk_act(folder))
        ' The activation server refuses even a name that lies in its folder.
        ServerFile(ActUser, Client.GetMAC() & "=01")
        Assert.True(String.IsNullOrEmpty(Client.get_tmp_act(Client.GetMAC() & "=01")))
    End Sub
End Class
