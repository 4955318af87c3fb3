''' <summary>
''' Dalritia's update, cloud backup, sales upload and clean-up, run as the other
''' jobs are, with the stand-ins laid where the code looks for them: rar.exe under ProgramFiles, net
''' on PATH, installutil.exe under its Windows path in the current folder, the SQL Server's catalog in
''' the ADODB stand-in's folder beside the program.
''' </summary>
Partial Public Class DalritiaTests
    ''' <summary>The catalog SalesDB of the server 127.0.0.1\INST (datacon's), with a basic table and more statements run.</summary>
    Private Function MakeCatalog(work As String, ParamArray more() As String) As String
        Dim folder = Path.Combine(work, "sqlserver", "127.0.0.1_inst")
        Directory.CreateDirectory(folder)
        Dim db = Path.Combine(folder, "SalesDB.db")
        File.Create(db).Close()
        Dim connection = Ado(work, "Connection")
        connection.Open("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & db)
        For Each statement In {"create table basic (aname text)", "insert into basic values ('Shop')"}.Concat(more)
            connection.Execute(statement)
        Next
        connection.Close()
        Return db
    End Function

    ''' <summary>A new object (Connection, Recordset) of the ADODB stand-in beside the program.</summary>
    Private Function Ado(work As String, type As String) As Object
        Return Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(work, "ADODB.dll")).GetType("ADODB." & type))
    End Function

    ''' <summary>Runs a job with rar.exe under ProgramFiles, net on PATH and installutil.exe in the work folder.</summary>
    Private Sub RunLaid(work As String, job As String, Optional answerNo As Boolean = False)
        LayInstallUtil(work)
        Dim start = JobStart(work, job)
        start.EnvironmentVariables("ProgramFiles") = BuildFolder("ProgramFiles")
        start.EnvironmentVariables("PATH") = BuildFolder("record") & ":" & Environment.GetEnvironmentVariable("PATH")
        ' The job's question box is answered No (Escape) by one waiting xdotool.
        Dim answer = If(answerNo, Process.Start("xdotool", "search --sync --onlyvisible --name ""Solrilio Utility"" key --window %1 Escape"), Nothing)
        Using program = Process.Start(start)
            Assert.True(program.WaitForExit(120000), job & " did not end")
        End Using
        If answer IsNot Nothing AndAlso Not answer.HasExited Then answer.Kill()
    End Sub

    <Fact>
    Public Sub NewUpdateInstallsTheNewerUpdate()
        Dim work = NewProgram(26)
        MakeCatalog(work)
        ' The update archive, made by the rar stand-in, holds the recording stand-in as solrilio.exe.
        Dim program = Path.Combine(NewWorkFolder(), "solrilio.exe")
        File.Copy(Path.Combine(BuildFolder("record"), "record.exe"), program)
        Dim archive = Path.Combine(FtpHome("updates@files.example"), "mater2026-01-02-03-04.rar")
        PlantActivationFiles("tmk@updates.example")
        Process.Start("mono", Path.Combine(BuildFolder("ProgramFiles"), "winrar", "rar.exe") & " a -ep " & archive & " " & program).WaitForExit()
        ' The installed program, running, is ended before the update.
        Dim installed = Path.Combine(NewWorkFolder(), "Solrilio")
        Process.Start("cp", "/bin/sleep " & installed).WaitForExit()
        Dim running = Process.Start(New ProcessStartInfo(installed, "300") With {.UseShellExecute = False})
        Try
            RunLaid(work, "new_update")
        Finally
            File.Delete(archive)
        End Try
        Assert.True(running.HasExited)
        If Year(DateAdd("d", 15, Today)) > Year(Today) Then
            ' Near the year's end the activation server is asked first: a licence check that refuses here.
            Assert.Equal("لا يمكن التحديث في الوقت الحالي", Status(work, "active.dat"))
            Return
        End If
        Dim update = Path.Combine(work, "backup", "Update")
        Assert.Equal("تمت عملية التحديث", Status(work, "active.dat"))
        Assert.Equal("لم يتم العثور علي ملف التنشيط", Status(work, "result.dat"))
        Assert.Single(Directory.GetFiles(Path.Combine(work, "backup"), "SalesDB-ما-قبل-التحديث-*.dat"))
        Assert.True(File.Exists(Path.Combine(update, "mater2026-01-02-03-04.rar")))
        ' solrilio.exe is started without waiting for it.
        For i = 1 To 50
            If File.ReadAllLines(Path.Combine(work, "calls.txt")).Length = 2 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal({"net stop first_service", "solrilio.exe"}, File.ReadAllLines(Path.Combine(work, "calls.txt")))
        Assert.Equal("/u D:\stk\first_service.exe", File.ReadAllText(Path.Combine(work, "installutil.log")).Trim())
        Dim tam = File.ReadAllBytes(Path.Combine(update, "Update26.TAM"))
        Assert.Equal(New Date(2026, 1, 2, 3, 4, 0), Date.FromOADate(BitConverter.ToDouble(tam, 0)))
    End Sub

    <Fact>
    Public Sub NewUpdateTellsWhenTheServersHoldNoUpdate()
        Dim work = NewProgram(26)
        MakeCatalog(work)
        SetSetting(work, "Upd_Server", "ftp://files.example/" & Stamp)
        SetSetting(work, "Upd_folder", Stamp)
        FtpHome("updates@files.example", Stamp) : FtpHome("tmk@updates.example", Stamp)
        RunLaid(work, "new_update")
        Assert.Equal("لا يوجد ملفات تحديث لهذا البرنامج", Status(work, "active.dat"))
        Assert.Equal("لا يوجد ملفات تحديث لهذا البرنامج", Status(work, "result.dat"))
        Assert.False(File.Exists(Path.Combine(work, "calls.txt")))
    End Sub

    <Fact>
    Public Sub NewUpdateAsksWhenNoUpdateIsNewerAndStopsOnNo()
        Dim work = NewProgram(26)
        MakeCatalog(work)
        SetSetting(work, "Upd_Server", "ftp://files.example/" & Stamp)
        SetSetting(work, "Upd_folder", Stamp)
        PutFile("updates@files.example", Stamp, "mater2026-01-02-03-04.rar")
        FtpHome("tmk@updates.example", Stamp)
        ' The installed version's date: d:\stk\PROGRAM-ver.txt, named by the program's number.
        Directory.CreateDirectory(Path.Combine(work, "d:", "stk"))
        File.WriteAllBytes(Path.Combine(work, "d:", "stk", "mater-ver.txt"), Fixed("2026-02-01", 50))
        RunLaid(work, "new_update", True)
        Assert.Equal("تم الغاء التحديث", Status(work, "active.dat"))
        Assert.False(File.Exists(Path.Combine(work, "calls.txt")))
    End Sub

    <Fact>
    Public Sub BackCluodBacksUpArchivesAndUploadsTheDatabase()
        Dim work = NewProgram(26)
        Dim db = MakeCatalog(work)
        Dim customer = New Random().Next(10000, 99999).ToString()
        SetSetting(work, "fcust", customer)
        SetSetting(work, "cloud_back_Server", "ftp://127.0.0.1:450/")
        RunLaid(work, "back_cluod")
        Assert.Equal("تم رفع قاعدة البيانات", Status(work, "result.dat"))
        Assert.Equal("تم", Status(work, "back_clud.dat"))
        Assert.Equal(File.ReadAllBytes(db), File.ReadAllBytes(Path.Combine(work, "backup", "SalesDB-" & customer & ".dat")))
        Dim local = Directory.GetFiles(Path.Combine(work, "backup"), "SalesDB-" & customer & "-*.rar").Single()
        Dim uploaded = Directory.GetFiles(FtpHome("<ftp-user>"), "SalesDB-" & customer & "-*.rar").Single()
        Assert.Equal(File.ReadAllBytes(local), File.ReadAllBytes(uploaded))
    End Sub

    <Fact>
    Public Sub BackCluodTellsWhenNoBackupFolderIsSet()
        Dim work = NewProgram(26)
        MakeCatalog(work)
        File.WriteAllBytes(Path.Combine(work, "bian5.FIL"), Fixed("", 250))
        RunLaid(work, "back_cluod")
        Assert.Equal("لم يتم تحديد مكان النسخ", Status(work, "result.dat"))
        Assert.Equal("لم يتم تحديد مكان النسخ", Status(work, "back_clud.dat"))
    End Sub

    <Fact>
    Public Sub SaleTableUploadsTheSalesRowsOnceAfterEachRun()
        Dim work = NewProgram(26)
        MakeCatalog(work, "create table sale_rec (val1 text, date_ datetime)", "insert into sale_rec values ('tea', '2026-01-02'), ('rice', '2026-01-03')")
        Dim customer = New Random().Next(10000, 99999).ToString()
        SetSetting(work, "fcust", customer)
        SetSetting(work, "pub_ip_service", "http://127.0.0.1:8081/")
        ' The first run makes sal_.mdb and shows its DROP's error; the second drops the first's table.
        For i = 1 To 2
            Finish(Start(work, "sale_table"))
            Dim archive = Path.Combine(FtpHome("cloud@backup.example"), "SalesDB-" & customer & "-127-0-0-1.rar"), folder = Extracted(archive)
            File.Delete(archive)
            Dim mdb = Ado(work, "Connection"), rows = Ado(work, "Recordset")
            mdb.Open("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path.Combine(folder, "SalesDB-" & customer & "-127-0-0-1.mdb"))
            rows.Open("select group_concat(ID || val1) from sales_tbl", mdb)
            Assert.Equal("1tea,2rice", rows.Fields(0).Value)
        Next
    End Sub

    <Fact>
    Public Sub CleanHdDeletesOnlyOldBackups()
        Dim work = NewProgram(26)
        Dim backup = Path.Combine(work, "backup")
        Dim names = {"old.dat", "old-ما-قبل-التحديث.dat", "new.dat", "Update/old.rar", "Update/old.txt", "Update/new.rar",
                     "Daily Backup/old.dat", "Daily Backup/old.rar", "Daily Backup/new.dat"}
        For Each name In names
            Dim file = Path.Combine(backup, name)
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            IO.File.WriteAllText(file, "x")
            IO.File.SetLastWriteTime(file, If(name.Contains("old"), Now.AddDays(-31), Now.AddDays(-30)))
        Next
        Run(work, "clean_hd")
        Assert.Equal({"Daily Backup/new.dat", "Daily Backup/old.rar", "Update/new.rar", "Update/old.txt", "new.dat", "old-ما-قبل-التحديث.dat"},
                     names.Where(Function(n) File.Exists(Path.Combine(backup, n))).OrderBy(Function(n) n, StringComparer.Ordinal))
        ' With no Update folder, Daily Backup is still pruned.
        Directory.Delete(Path.Combine(backup, "Update"), True)
        IO.File.SetLastWriteTime(Path.Combine(backup, "Daily Backup/new.dat"), Now.AddDays(-31))
        Run(work, "clean_hd")
        Assert.False(File.Exists(Path.Combine(backup, "Daily Backup/new.dat")))
    End Sub
End Class
