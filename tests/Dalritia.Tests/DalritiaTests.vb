Imports System.Text
Imports System.Xml.Linq

''' <summary>
''' Dalritia's jobs, each run as the suite starts it: `mono Dalritia.exe JOB` (MONO_IOMAP=all, an
''' Arabic locale so that its status files are written in the Arabic code page) in a copy of the
''' program whose folder holds bian3.FIL, datacon{N}.stk and bian5.FIL, against the FTP stand-in.
''' </summary>
Public Class DalritiaTests
    Private ReadOnly Arabic As Encoding = Encoding.GetEncoding(1256)
    Private ReadOnly Stamp As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    ''' <summary>A copy of the program for program number prg (bian3.FIL holds prg - 1), its backup folder work/backup.</summary>
    Private Function NewProgram(prg As Short) As String
        Dim work = NewWorkFolder()
        For Each f In Directory.GetFiles(BuildFolder("Dalritia"))
            File.Copy(f, Path.Combine(work, Path.GetFileName(f)))
        Next
        File.WriteAllBytes(Path.Combine(work, "bian3.FIL"), BitConverter.GetBytes(CShort(prg - 1)))
        File.WriteAllBytes(Path.Combine(work, "datacon" & prg & ".stk"), Fixed(Encoded("SalesDB"), 100).Concat(Fixed(Encoded("PC1\INST"), 100)).Concat(Fixed(Encoded("127.0.0.1"), 100)).ToArray())
        File.WriteAllBytes(Path.Combine(work, "bian5.FIL"), Fixed(Path.Combine(work, "backup"), 250))
        Directory.CreateDirectory(Path.Combine(work, "backup"))
        Return work
    End Function

    Private Function Fixed(text As String, length As Integer) As Byte()
        Return Arabic.GetBytes(text.PadRight(length))
    End Function

    ''' <summary>A datacon field as the suite stores it: an offset character, then each character moved up by it.</summary>
    Private Function Encoded(text As String) As String
        Return ChrW(3) & New String(text.Select(Function(c) ChrW(AscW(c) + 3)).ToArray())
    End Function

    ''' <summary>Sets one of the program's settings in its Dalritia.exe.config.</summary>
    Private Sub SetSetting(work As String, name As String, value As String)
        Dim config = Path.Combine(work, "Dalritia.exe.config")
        Dim doc = XDocument.Load(config)
        doc.Descendants("setting").First(Function(s) s.@name = name).Element("value").Value = value
        doc.Save(config)
    End Sub

    ''' <summary>How the suite starts a job: mono Dalritia.exe JOB in the work folder, paths mapped, the Arabic code page.</summary>
    Private Function JobStart(work As String, job As String) As ProcessStartInfo
        Dim start As New ProcessStartInfo("mono", "Dalritia.exe " & job) With {.WorkingDirectory = work, .UseShellExecute = False}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables("LANG") = "ar_EG.UTF-8"
        start.EnvironmentVariables("LC_ALL") = "ar_EG.UTF-8"
        Return start
    End Function

    Private Sub Run(work As String, job As String)
        Using program = Process.Start(JobStart(work, job))
            Assert.True(program.WaitForExit(120000), job & " did not end")
        End Using
    End Sub

    ''' <summary>The text of a status file's first record.</summary>
    Private Function Status(work As String, name As String) As String
        Return Arabic.GetString(File.ReadAllBytes(Path.Combine(work, name))).TrimEnd()
    End Function

    ''' <summary>An update archive on the FTP stand-in, named by program and date as the server names them.</summary>
    Private Function PutFile(user As String, folder As String, name As String, Optional text As String = "x") As String
        Dim file = Path.Combine(FtpHome(user, folder), name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>This machine's activation files, put by hand into the activation folder of user on the stand-in.</summary>
    Private Sub PlantActivationFiles(user As String)
        For Each nic In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            PutFile(user, "activation", nic.GetPhysicalAddress().ToString() & "-47.sec")
        Next
    End Sub

    <Fact>
    Public Sub ChkUpdateTellsOfANewerUpdate()
        Dim work = NewProgram(47)
        SetSetting(work, "Upd_Server", "ftp://files.example/" & Stamp)
        PutFile("updates@files.example", Stamp, "Tclinic2026-01-05-10-30.rar")
        Run(work, "chk_update")
        Assert.Equal("بوجد اصدار احدث من برنامج تمكين .. يمكن عمل تحديث الان", Status(work, "chk_upt.dat"))
        Assert.Equal("تم البحث عن التحديثات", Status(work, "result.dat"))
    End Sub

    <Fact>
    Public Sub ChkUpdateFindsNothingNewerThanTheInstalledVersion()
        Dim work = NewProgram(47)
        SetSetting(work, "Upd_Server", "ftp://files.example/" & Stamp)
        SetSetting(work, "Upd_folder", Stamp)
        PutFile("updates@files.example", Stamp, "Tclinic2026-01-05-10-30.rar")
        PutFile("tmk@updates.example", Stamp, "Tclinic2026-01-06-10-30.rar")
        ' The installed version's date, d:\stk\PROGRAM-ver.txt: under Mono, d: is a folder of the current one.
        Directory.CreateDirectory(Path.Combine(work, "d:", "stk"))
        File.WriteAllBytes(Path.Combine(work, "d:", "stk", "Tclinic-ver.txt"), Fixed("2026-02-01", 50))
        Run(work, "chk_update")
        Assert.Equal("تم", Status(work, "chk_upt.dat"))
    End Sub

    <Fact>
    Public Sub ChkUpdateAsksTheTmkServerWhenTheUpdateServerHasNone()
        Dim work = NewProgram(47)
        SetSetting(work, "Upd_Server", "ftp://files.example/" & Stamp)
        SetSetting(work, "Upd_folder", Stamp)
        FtpHome("updates@files.example", Stamp)
        PutFile("tmk@updates.example", Stamp, "Tclinic2026-01-06-10-30.rar")
        Run(work, "chk_update")
        Assert.Equal("بوجد اصدار احدث من برنامج تمكين .. يمكن عمل تحديث الان", Status(work, "chk_upt.dat"))
    End Sub

    <Fact>
    Public Sub DwnUpdateWithNoUpdateSaysSo()
        Dim work = NewProgram(47)
        SetSetting(work, "Upd_Server", "ftp://files.example/" & Stamp)
        FtpHome("updates@files.example", Stamp)
        Run(work, "dwn_update")
        Assert.Equal("تم", Status(work, "down_u.dat"))
        Assert.Empty(Directory.GetFiles(Path.Combine(work, "backup", "Update")))
    End Sub

    <Fact>
    Public Sub DwnUpdateDownloadsFromTheTmkServerWhenTheUpdateServerHasNone()
        Dim work = NewProgram(47)
        SetSetting(work, "Upd_Server", "ftp://files.example/" & Stamp)
        SetSetting(work, "Upd_folder", Stamp)
        FtpHome("updates@files.example", Stamp)
        PutFile("tmk@updates.example", Stamp, "Tclinic2026-01-06-10-30.rar", "tmk")
        Run(work, "dwn_update")
        Assert.Equal("tmk", File.ReadAllText(Path.Combine(work, "backup", "Update", "Tclinic2026-01-06-10-30.rar")))
    End Sub

    <Fact>
    Public Sub DwnUpdateDownloadsTheNewestUpdate()
        Dim work = NewProgram(42)
        Dim older = PutFile("updates@files.example", "", "clincx2025-03-04-05-06.rar", "old")
        Dim newest = PutFile("updates@files.example", "", "clincx2025-03-05-05-06.rar", "new")
        Try
            Run(work, "dwn_update")
            Assert.Equal("new", File.ReadAllText(Path.Combine(work, "backup", "Update", "clincx2025-03-05-05-06.rar")))
            Assert.False(File.Exists(Path.Combine(work, "backup", "Update", "clincx2025-03-04-05-06.rar")))
            Assert.Equal("تم البحث عن التحديثات", Status(work, "result.dat"))
        Finally
            File.Delete(older) : File.Delete(newest)
        End Try
    End Sub

    <Fact>
    Public Sub ChkUpdateTMakesTheNormalUpdateFolder()
        Dim work = NewProgram(47)
        Run(work, "chk_update_T")
        Assert.True(Directory.Exists(Path.Combine(work, "backup", "Update", "normal")))
    End Sub

    <Fact>
    Public Sub DownReportDownloadsTheBarcodeSettings()
        Dim work = NewProgram(47)
        SetSetting(work, "yp_rep_folder", Stamp)
        PutFile("tmk@updates.example", Stamp, "Barcode_sit.exe", "exe")
        PutFile("tmk@updates.example", Stamp, "Bar_sit.mdb", "mdb")
        Run(work, "down_report")
        Assert.Equal("تم انزال اعدادات الباركود", Status(work, "result.dat"))
        Assert.Equal("exe", File.ReadAllText(Path.Combine(work, "Barcode_sit.exe")))
        Assert.Equal("mdb", File.ReadAllText(Path.Combine(work, "Bar_sit.mdb")))
    End Sub

    <Fact>
    Public Sub DownReportFailsWhenTheSettingsAreMissing()
        Dim work = NewProgram(47)
        SetSetting(work, "yp_rep_folder", Stamp)
        PutFile("tmk@updates.example", Stamp, "Barcode_sit.exe", "exe")
        Run(work, "down_report")
        Assert.Equal("فشل انزال اعدادات الباركود", Status(work, "result.dat"))
    End Sub

    <Fact>
    Public Sub ChkMsg2DownloadsTheMessagesFromEitherServer()
        Dim work = NewProgram(47)
        SetSetting(work, "Ymsg_Server", "ftp://updates.example/" & Stamp)
        SetSetting(work, "Ymsg_folder", Stamp)
        SetSetting(work, "fcust", "77")
        PutFile("tmk@updates.example", Stamp, "msg_47.txt", "all")
        PutFile("tmk@files.example", Stamp, "cmsg_77.txt", "customer")
        Run(work, "chk_msg2")
        Assert.Equal("تم تنزيل ملف الرسالة", Status(work, "result.dat"))
        Assert.Equal("all", File.ReadAllText(Path.Combine(work, "msg_47.txt")))
        Assert.Equal("customer", File.ReadAllText(Path.Combine(work, "cmsg_77.txt")))
    End Sub
End Class
