''' <summary>
''' Dalritia's problem reports, activation and screen recording, run as the suite starts
''' them, their windows answered with xdotool: Mono names each form's and control's X window with its
''' Text, which xdotool's search can't match in Arabic, so the visible windows are listed and named.
''' </summary>
Partial Public Class DalritiaTests
    Private Function Xdotool(args As String) As String
        Using program = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .StandardOutputEncoding = Text.Encoding.UTF8})
            Dim answer = program.StandardOutput.ReadToEnd()
            program.WaitForExit()
            Return answer.Trim()
        End Using
    End Function

    ''' <summary>The visible window (form or control) named name, waiting up to seconds; "" when none.</summary>
    Private Function Window(name As String, Optional seconds As Integer = 30) As String
        For i = 0 To seconds * 2
            For Each id In Xdotool("search --onlyvisible --name .").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                If Xdotool("getwindowname " & id) = name Then Return id
            Next
            If i < seconds * 2 Then Threading.Thread.Sleep(500)
        Next
        Return ""
    End Function

    Private Sub Click(window As String, Optional x As Integer = 5, Optional y As Integer = 5)
        Assert.NotEqual("", window)
        Xdotool("mousemove --window " & window & " " & x & " " & y & " click 1")
        Threading.Thread.Sleep(500)
    End Sub

    Private Sub Type(window As String, x As Integer, y As Integer, text As String)
        Click(window, x, y)
        Xdotool("type --delay 30 """ & text & """")
    End Sub

    ''' <summary>Starts a job with rar.exe under ProgramFiles, as the other jobs are started.</summary>
    Private Function Start(work As String, job As String) As Process
        Dim info = JobStart(work, job)
        info.EnvironmentVariables("ProgramFiles") = BuildFolder("ProgramFiles")
        Return Process.Start(info)
    End Function

    ''' <summary>Waits for the program to end, answering its message box (OK).</summary>
    Private Sub Finish(program As Process)
        Try
            For i = 1 To 300
                If program.WaitForExit(500) Then Return
                Dim ok = Window("OK", 0)
                If ok <> "" Then Click(ok)
            Next
            Assert.True(False, "the job did not end")
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    ''' <summary>The problem report window: title, description, then the named button.</summary>
    Private Sub AnswerReport(title As String, description As String, ParamArray buttons() As String)
        Dim form = Window("Solrilio Utility")
        If title <> "" Then Type(form, 60, 20, title)
        If description <> "" Then Type(form, 60, 50, description)
        For Each button In buttons
            Click(Window(button))
        Next
    End Sub

    ''' <summary>A new folder holding the files of an uploaded archive, taken out by the archive stand-in.</summary>
    Private Function Extracted(archive As String) As String
        Dim folder = NewWorkFolder()
        Process.Start("mono", Path.Combine(BuildFolder("ProgramFiles"), "winrar", "rar.exe") & " x """ & archive & """ " & folder).WaitForExit()
        Return folder
    End Function

    ''' <summary>The names of the files in an uploaded report (with the logs').</summary>
    Private Function Entries(archive As String) As HashSet(Of String)
        Return New HashSet(Of String)(Directory.GetFiles(Extracted(archive)).Select(Function(f) Path.GetFileName(f)))
    End Function

    <Fact>
    Public Sub SendErrUploadsTheReportWithTheDatabaseAndRecordingWhenThisIsItsServer()
        Dim work = NewProgram(47)
        ' datacon names this machine as the database server, so the database can be attached.
        Dim host = Net.Dns.GetHostName()
        File.WriteAllBytes(Path.Combine(work, "datacon47.stk"), Fixed(Encoded("SalesDB"), 100).Concat(Fixed(Encoded("PC1"), 100)).Concat(Fixed(Encoded(host), 100)).ToArray())
        MakeCatalog(work)
        If UCase(host).EndsWith("C") Then host = host.Substring(0, host.Length - 1)
        Directory.Move(Path.Combine(work, "sqlserver", "127.0.0.1_inst"), Path.Combine(work, "sqlserver", host.ToLower()))
        SetSetting(work, "tmk_server", "ftp://updates.example/" & Stamp)
        Dim tasks = FtpHome("tmk@updates.example", Stamp & "/EMP_tasks")
        Record(work)
        Dim program = Start(work, "send_err")
        AnswerReport("Login fails", "It says no", "إرفاق قاعدة البيانات", "إرفاق تسجيل الشاشة", "إرسال")
        Finish(program)
        Dim report = Directory.GetFiles(tasks).Single()
        Assert.StartsWith("Tmk-Tclinic-0-0-", Path.GetFileName(report))
        Assert.EndsWith("-Shop=Login fails_0.rar", report)
        Assert.Superset(New HashSet(Of String) From {"SalesDB.dat", "err_desc.txt", "err_pict.png", "err_title.txt", "tmk_avi.avi"}, Entries(report))
        Assert.Equal("تم  رفع المشكله", Status(work, "send_us.dat"))
    End Sub

    <Fact>
    Public Sub SendErrCancelEndsTheProgram()
        Dim work = NewProgram(47)
        MakeCatalog(work)
        Dim program = Start(work, "send_err")
        AnswerReport("Login fails", "", "إلغاء")
        Finish(program)
        Assert.False(File.Exists(Path.Combine(work, "err_cap", "err_title.txt")))
        Assert.False(File.Exists(Path.Combine(work, "send_us.dat")))
    End Sub

    <Fact>
    Public Sub SendErrWithNothingEnteredOrAttachedSendsNothing()
        Dim work = NewProgram(47)
        MakeCatalog(work)
        Dim program = Start(work, "send_err")
        ' The screen picture is attached unless unticked.
        AnswerReport("", "", "إرفاق صورة الشاشة", "إرسال")
        Finish(program)
        Assert.True(File.Exists(Path.Combine(work, "err_cap", "err_title.txt")))
        Assert.Empty(Directory.GetFiles(Path.Combine(work, "err_cap"), "*.rar"))
        Assert.False(File.Exists(Path.Combine(work, "send_us.dat")))
    End Sub

    <Fact>
    Public Sub SendErrLogsAnErrorAfterTheDialogAndEnds()
        Dim work = NewProgram(47)
        ' No catalog was made: the server makes an empty one, where "select * from basic" fails.
        Dim program = Start(work, "send_err")
        AnswerReport("Login fails", "", "إرسال")
        Finish(program)
        Assert.Equal(0, program.ExitCode)
        Assert.Contains("send err --- ", File.ReadAllText(Directory.GetFiles(Path.Combine(work, "logs")).Single()))
    End Sub

    <Fact>
    Public Sub SendErrNNUploadsTheShortReport()
        Dim work = NewProgram(47)
        SetSetting(work, "tmk_serverT", "ftp://files.example/" & Stamp)
        Dim tasks = FtpHome("tmk@files.example", Stamp & "/EMP_tasks")
        Dim program = Start(work, "send_errNN")
        AnswerReport("Slow", "", "إرسال")
        Finish(program)
        Dim report = Directory.GetFiles(tasks).Single()
        Assert.StartsWith("Tmk-Tclinic-0-0-", Path.GetFileName(report))
        Assert.EndsWith("-=Slow_0.rar", report)
        Assert.Superset(New HashSet(Of String) From {"err_pict.png", "err_title.txt"}, Entries(report))
        Assert.Equal("تم  رفع المشكله", Status(work, "send_us.dat"))
    End Sub

    <Fact>
    Public Sub SendErrNNTellsOfAFailedUpload()
        Dim work = NewProgram(47)
        ' A folder the server doesn't have.
        SetSetting(work, "tmk_serverT", "ftp://files.example/" & Stamp)
        Dim program = Start(work, "send_errNN")
        AnswerReport("Slow", "", "إرسال")
        Finish(program)
        Assert.Equal("فشل رفع المشكله .. نرجو اعادة المحاولة", Status(work, "send_us.dat"))
    End Sub

    <Fact>
    Public Sub DoActivat2ShowsTheTermsThenTheLicenceCheckRefusesWhateverTheServerHolds()
        Dim work = NewProgram(47)
        ' This machine's activation files, put by hand on the activation server, do not pass the check.
        For Each user In {"tmk@updates.example", "tmk@files.example"}
            PlantActivationFiles(user)
            PutFile(user, "activation", "autoactiv002.ttt")
        Next
        Dim program = Start(work, "do_activat2")
        Window("شروط الترخيص")
        Click(Window("2")) : Click(Window("3"))
        Click(Window("موافق"))
        Finish(program)
        Assert.Equal("لم يتم العثور علي ملف التنشيط", Status(work, "result.dat"))
        Assert.Equal("لم يتم العثور علي ملف التنشيط", Status(work, "act_.dat"))
        Assert.False(File.Exists(Path.Combine(work, "autoactiv.exe")))
    End Sub

    <Fact>
    Public Sub DoActivat2DisagreeEndsTheProgram()
        Dim work = NewProgram(47)
        Dim program = Start(work, "do_activat2")
        Click(Window("غير موافق"))
        Finish(program)
        Assert.Equal("تم إلغاء التفعيل", Status(work, "act_.dat"))
        Assert.False(File.Exists(Path.Combine(work, "result.dat")))
    End Sub

    ''' <summary>rec_avi run as the suite runs it: Record, two seconds, Stop.</summary>
    Private Sub Record(work As String)
        Dim program = Start(work, "rec_avi")
        Window("Solrilio Record")
        Click(Window("تسجيل"))
        Threading.Thread.Sleep(2000)
        Click(Window("ايقاف"))
        Finish(program)
    End Sub

    <Fact>
    Public Sub RecAviRecordsTheScreenIntoAnAvi()
        Dim work = NewProgram(47)
        Record(work)
        Dim avi = File.ReadAllBytes(Path.Combine(work, "AVI", "tmk_avi.avi"))
        Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(avi, 0, 4))
        Assert.Equal("AVI ", Text.Encoding.ASCII.GetString(avi, 8, 4))
        Assert.Empty(Directory.GetFiles(Path.Combine(work, "AVI"), "*.png"))
    End Sub
End Class
