Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ZalneTor

''' <summary>
''' ZalneTor's jobs as a caller runs them: against the FTP stand-in, the SQL Server stand-in
''' (ADODB) and the Crystal Reports stand-in, whose print records show what each report printed.
''' Mono's print dialog is answered by pressing its buttons from a timer.
''' </summary>
Public Class ZalneTorTests
    Private Const UpdUser As String = "update@updates.example", UpdPass As String = "<UPDATE_DOWNLOAD_PASSWORD>"
    Private ReadOnly helper As New FtpAndPrintHelper
    Private ReadOnly tag As String = Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly work As String = NewWorkFolder()
    Private ReadOnly prints As String = Path.Combine(work, "prints")

    Public Sub New()
        Environment.SetEnvironmentVariable("CRYSTAL_PRINTS", prints)
        Environment.SetEnvironmentVariable("ADODB_DATA", Path.Combine(work, "sql"))
    End Sub

    ' Runs action while a timer offers each open window, newest first, to answer; tells whether one was taken.
    Private Shared Function Answering(answer As Func(Of Form, Boolean), action As Action) As Boolean
        Dim taken = False, ticks = 0
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ticks += 1
                               For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                                   If answer(f) Then taken = True : t.Stop() : Return
                               Next
                               If ticks > 100 Then t.Stop() : Application.OpenForms.Cast(Of Form)().ToList().ForEach(Sub(f) f.Close())
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
        Return taken
    End Function

    Private Shared Function AllControls(c As Control) As List(Of Control)
        Dim all As New List(Of Control) From {c}
        For Each child As Control In c.Controls
            all.AddRange(AllControls(child))
        Next
        Return all
    End Function

    ' Answers the print dialog: sets the copies, then presses button.
    Private Shared Function DialogAnswer(button As String, copies As Integer) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim b = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(x) x.Text = button)
                   Dim n = AllControls(f).OfType(Of NumericUpDown)().FirstOrDefault()
                   If b Is Nothing OrElse n Is Nothing Then Return False
                   n.Value = copies
                   b.PerformClick()
                   Return True
               End Function
    End Function

    ' Runs print with the print dialog answered; gives the print records it wrote.
    Private Function Printed(print As Action, Optional button As String = "OK", Optional copies As Integer = 2) As String()
        If Directory.Exists(prints) Then Directory.Delete(prints, True)
        Answering(DialogAnswer(button, copies), print)
        If Not Directory.Exists(prints) Then Return {}
        Return Directory.GetFiles(prints).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    Private Function Template(name As String, ParamArray lines As String()) As String
        Dim file = Path.Combine(work, name & ".rpt")
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    Private Shared Sub AssertHolds(record As String, ParamArray lines As String())
        Dim have = record.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        For Each line In lines
            Assert.Contains(line, have)
        Next
    End Sub

    Private Shared Sub WriteUpdateDate(folder As String, prg As Integer, d As Date)
        Dim n = FreeFile()
        FileOpen(n, Path.Combine(folder, "Update" & prg & ".TAM"), OpenMode.Random, , , 8)
        FilePut(n, d, 1)
        FileClose(n)
    End Sub

    ' Calls FtpAndPrintHelper through the caller program, whose .config points UpdateLServer at this machine.
    Private Shared Function CallerSays(ParamArray args As String()) As String
        Dim caller = Path.Combine(BuildFolder("ZalneTor.Caller"), "ZalneTor.Caller.exe")
        Dim p = Process.Start(New ProcessStartInfo("mono", """" & caller & """ " & String.Join(" ", args)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim answer = p.StandardOutput.ReadToEnd().Trim()
        p.WaitForExit()
        Return answer
    End Function

    <Fact>
    Public Sub Upload_PutsTheFileOnTheServer()
        Dim name = "z1-" & tag & ".txt", local = Path.Combine(work, name)
        File.WriteAllText(local, "z1")
        Assert.Equal("ok", helper.FtpUploadFile(local, "ftp://updates.example/" & name, UpdUser, UpdPass))
        helper.uploadFileUsingFTP("ftp://updates.example/b" & name, local, UpdUser, UpdPass)
        Assert.Equal("z1", File.ReadAllText(Path.Combine(FtpHome(UpdUser), name)))
        Assert.Equal("z1", File.ReadAllText(Path.Combine(FtpHome(UpdUser), "b" & name)))
        ' A refused login comes back as the error's message.
        Assert.NotEqual("ok", helper.FtpUploadFile(local, "ftp://updates.example/c" & name, UpdUser, "wrong"))
    End Sub

    <Fact>
    Public Sub NewestUpdate_IsComparedWithTheInstalledDate()
        Dim prefix = "z2" & tag & "_", newest = prefix & "2031-05-06-07-08.rar"
        For Each d In {"2031-05-06-07-08", "2030-01-02-03-04"}
            File.WriteAllText(Path.Combine(FtpHome(UpdUser), prefix & d & ".rar"), "")
            File.WriteAllText(Path.Combine(FtpHome("backup@lan-server.example", "Updates"), prefix & d & ".rar"), "")
        Next
        Assert.Equal(newest, helper.get_update(prefix, work, 7))
        WriteUpdateDate(work, 7, #6/1/2031#)
        Assert.Equal("XXX" & newest, helper.get_update(prefix, work, 7))
        ' A prefix that no file has brings no name from the call before.
        Assert.Equal("XXX", helper.get_update("no" & prefix, work, 7))
        ' get_updateL reaches the LAN server through the UpdateLServer setting, read from the caller's .config.
        Assert.Equal("XXX" & newest, CallerSays("get_updateL", prefix, work, "7"))
        WriteUpdateDate(work, 7, #1/1/2031#)
        Assert.Equal(newest, CallerSays("get_updateL", prefix, work, "7"))
    End Sub

    <Fact>
    Public Sub Downloads_WriteTheServerFileIntoTheFolder()
        Dim name = "z3-" & tag & ".bin"
        File.WriteAllText(Path.Combine(FtpHome(UpdUser), name), "z3")
        Dim folder = Function(n As String) Directory.CreateDirectory(Path.Combine(work, n)).FullName & "/"
        Assert.True(helper.down_sec(name, folder("sec"), UpdUser, UpdPass))
        Assert.True(helper.down_file("ftp://updates.example", name, folder("file"), UpdUser, UpdPass))
        Assert.True(helper.down_updl(name, folder("updl"), "ftp://updates.example", UpdUser, UpdPass))
        Assert.True(helper.down_upd(name, folder("upd")))
        Assert.True(helper.down_updatep(name, folder("updatep")))
        For Each f In {"sec", "file", "updl", "upd", "updatep"}
            Assert.Equal("z3", File.ReadAllText(Path.Combine(work, f, name)))
        Next
        Assert.False(helper.down_file("ftp://updates.example", "no-" & name, folder("file"), UpdUser, UpdPass))
        Assert.False(helper.down_updatep("no-" & name, folder("updatep")))
        Assert.False(helper.down_sec("no-" & name, folder("sec"), UpdUser, UpdPass))
        Assert.False(helper.down_updl("no-" & name, folder("updl"), "ftp://updates.example", UpdUser, UpdPass))
        Assert.False(helper.down_upd("no-" & name, folder("upd")))
    End Sub

    <Fact>
    Public Sub FilePresent_LooksInTheServerFolder()
        Dim name = "z4-" & tag & ".txt"
        File.WriteAllText(Path.Combine(FtpHome(UpdUser), name), "")
        Assert.True(helper.get_file("ftp://updates.example/", UpdUser, UpdPass, "", work, name))
        Assert.False(helper.get_file("ftp://updates.example/", UpdUser, UpdPass, "", work, "no-" & name))
    End Sub

    <Fact>
    Public Sub Preview_ShowsTheReportForTheDatabase()
        Dim rpt = Template("z5", "table stock", "text title Stock")
        Dim shown As String() = Nothing
        Assert.True(Answering(Function(f)
                                  If Not TypeOf f Is prn_view Then Return False
                                  shown = AllControls(f).OfType(Of TextBox)().First().Lines
                                  f.Close()
                                  Return True
                              End Function, Sub() helper.sec_p(rpt, "clo_stk")))
        AssertHolds(String.Join(vbLf, shown), "table stock server= database=clo_stk user= password=", "text title Stock")
    End Sub

    <Fact>
    Public Sub PrintWindow_AsksForThePrinter()
        Dim result As Boolean
        Assert.True(Answering(DialogAnswer("OK", 1), Sub() result = helper.prn_ph()))
        Assert.True(result)
    End Sub

    <Fact>
    Public Sub LabelReports_PrintWithLogonMarginsAndFonts()
        Dim fields = {"f11", "f61", "f41", "f91", "f21", "f71", "f51", "f31", "c11", "f81", "f311", "f321"}
        Dim label = Template("label", {"table items", "section Section3 200"}.Concat(fields.Select(Function(f) "field " & f)).ToArray())
        Dim label12 = Template("label12", "table items", "section Section3 200", "text f11 code")
        Dim labelZ = Template("labelZ", "table items", "parameter xuser")
        Dim logOn = "table items server= database=stk user=sa password=pw"
        Dim font = Function(f As String, style As String) "field " & f & " font=Serif 9 " & style
        Dim cases As New List(Of Tuple(Of Action, String()))
        Dim add = Sub(print As Action, lines As String()) cases.Add(Tuple.Create(print, lines))
        add(Sub() helper.print_bar1("stk", label, 100, "pw"), {logOn, dialogLine, "margins top=100 left=0 bottom=0 right=0"})
        add(Sub() helper.print_bar1W("stk", label, 100, "pw"), {logOn, dialogLine, "margins top=100 left=0 bottom=0 right=0"})
        add(Sub() helper.print_bar2W("stk", label, 100, "pw"), {logOn, dialogLine})
        add(Sub() helper.print_bar3N("stk", label, 100, 50, "Serif", 9, "pw"), {logOn, dialogLine, "margins top=100 left=50 bottom=0 right=0", font("f11", "Regular"), "field f61"})
        add(Sub() helper.print_bar1N("stk", label, 100, 50, "Serif", 9, "pw"), {logOn, dialogLine, font("f11", "Regular"), font("f61", "Regular")})
        add(Sub() helper.print_bar1NW("stk", label, "Serif", 9, "pw"), {logOn, dialogLine, "margins top=0 left=0 bottom=0 right=0", font("f11", "Regular")})
        add(Sub() helper.print_bar2N("stk", label, 100, 50, "Serif", 9, "pw"), {logOn, dialogLine, "margins top=100 left=50 bottom=0 right=0", font("f11", "Regular")})
        add(Sub() helper.print_bar1Nn("stk", label, 100, 50, "Serif", 9, "pw", "Serif", 9, 1, "Serif", 9, 0, "Serif", 9, 1),
            {logOn, dialogLine, font("f11", "Regular"), font("f61", "Regular"), font("f41", "Bold"), font("f91", "Bold"), font("f21", "Regular"), font("f71", "Regular"),
             font("f51", "Bold"), font("f31", "Bold"), font("c11", "Bold"), font("f81", "Bold"), font("f311", "Bold"), font("f321", "Bold")})
        add(Sub() helper.print_bar2("stk", label, 100, 50), {"table items server= database=stk user=sa password=<SA_PASSWORD>", dialogLine})
        add(Sub() helper.print_bar12("stk", label12, 100, 8, "pw"), {logOn, dialogLine, "section Section3 height=10", "text f11 code"})
        add(Sub() helper.print_sec("stk", label, 100), {"table items server= database=stk user= password=", dialogLine, "margins top=0 left=0 bottom=0 right=0"})
        ' print_bar1Z prints one copy with no dialog, the user in the xuser parameter.
        add(Sub() helper.print_bar1Z("stk", labelZ, 100, "pw", 5), {logOn, "copies 1 collated False pages 0-0", "margins top=100 left=0 bottom=0 right=0", "parameter xuser = 5"})
        For Each c In cases
            AssertHolds(Assert.Single(Printed(c.Item1)), c.Item2)
        Next
    End Sub

    <Fact>
    Public Sub Cancel_PrintsNothing()
        Dim label = Template("label", "table items", "field f11")
        Assert.Empty(Printed(Sub() helper.print_bar1("stk", label, 100, "pw"), "Cancel"))
        Assert.Empty(Printed(Sub() helper.print_bar3N("stk", label, 100, 50, "Serif", 9, "pw"), "Cancel"))
    End Sub

    <Fact>
    Public Sub MissingObject_FailsUnlessTheCodeGoesOn()
        Dim bare = Template("bare", "table items", "field f11")
        Assert.Throws(Of COMException)(Sub() helper.print_bar3N("stk", Template("none", "table items"), 100, 50, "Serif", 9, "pw"))
        ' print_bar1N resumes past a missing object, print_bar1Nn catches each one.
        AssertHolds(Assert.Single(Printed(Sub() helper.print_bar1N("stk", bare, 100, 50, "Serif", 9, "pw"))), "field f11 font=Serif 9 Regular")
        AssertHolds(Assert.Single(Printed(Sub() helper.print_bar1Nn("stk", bare, 100, 50, "Serif", 9, "pw", "Serif", 9, 0, "Serif", 9, 0, "Serif", 9, 0))), "field f11 font=Serif 9 Regular")
        ' print_bar1Z fails on a template without its xuser parameter.
        Assert.Throws(Of COMException)(Sub() helper.print_bar1Z("stk", bare, 100, "pw", 5))
    End Sub

    ' The [print] table of a catalog on the SQL Server stand-in, with the given rows (column, value pairs).
    Private Function PrintTable(catalog As String, svr As String, ParamArray rows As Dictionary(Of String, Object)()) As ADODB.Connection
        Dim con As New ADODB.Connection
        con.Open("Provider=SQLOLEDB.1;User ID=sa;Initial Catalog=" & catalog & ";Data Source=" & svr)
        con.Execute("create table [print] (" & String.Join(", ", Enumerable.Range(1, 18).Select(Function(i) "f" & i & " text")) & ", photo blob)")
        Dim rec As New ADODB.Recordset
        rec.Open("select * from [print]", con)
        For Each row In rows
            rec.AddNew()
            For Each v In row
                rec.Fields(v.Key).Value = v.Value
            Next
            rec.Update()
        Next
        Return con
    End Function

    Private Function Rows(con As ADODB.Connection, Optional table As String = "[print]") As List(Of Dictionary(Of String, Object))
        Dim rec As New ADODB.Recordset, all As New List(Of Dictionary(Of String, Object))
        rec.Open("select * from " & table, con)
        Do While Not rec.EOF
            all.Add(Enumerable.Range(0, rec.Fields.Count).ToDictionary(Function(i) rec.Fields(i).Name, Function(i) rec.Fields(i).Value))
            rec.MoveNext()
        Loop
        Return all
    End Function

    Private Function Picture(name As String, Optional width As Integer = 4) As String
        Dim file = Path.Combine(work, name)
        Using b As New Bitmap(width, 4)
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    Private Shared Function IsPng(value As Object) As Boolean
        Return TypeOf value Is Byte() AndAlso CType(value, Byte()).Take(4).SequenceEqual(New Byte() {&H89, &H50, &H4E, &H47})
    End Function

    <Fact>
    Public Sub PictureReport_StoresEachPictureThroughSqlClientAndPrints()
        ' SqlClient reaches the SQL Server stand-in, which serves the catalogs of SQLSERVER_DATA.
        Environment.SetEnvironmentVariable("ADODB_DATA", Environment.GetEnvironmentVariable("SQLSERVER_DATA"))
        Dim con = PrintTable("CLO_STK", "dbserver.example\instance1", New Dictionary(Of String, Object) From {{"f1", "a"}, {"f13", Picture("z8.png")}})
        con.Execute("create table image (f1 text, photo blob)")
        ' GDI+ opens the fixed pictures' paths as written: files of those names in the current folder.
        Picture("C:\Users\User\Desktop\picture.jpg", 5)
        Picture("C:\Users\User\Desktop\picture3.jpg", 6)
        Dim rpt = Template("pict", "table image"), here = Environment.CurrentDirectory
        Dim stored = Function() Rows(con, "image").Select(Function(r) r("f1").ToString() & New Bitmap(New MemoryStream(CType(r("photo"), Byte()))).Width)
        Environment.CurrentDirectory = work
        Try
            AssertHolds(Assert.Single(Printed(Sub() Call New ReportPrinter().prn_pict("clo_stk", rpt))), "table image server= database=clo_stk user=sa password=YOUR_PASSWORD", dialogLine)
            Assert.Equal({"a4", "5", "6", "6"}, stored())
            ' A [print] row whose picture is missing ends the loop; the rows before it stay.
            con.Execute("insert into [print] (f1, f13) values ('b', 'absent.png')")
            Assert.Throws(Of FileNotFoundException)(Sub() Call New ReportPrinter().prn_pict("clo_stk", rpt))
            Assert.Equal({"a4"}, stored())
        Finally
            Environment.CurrentDirectory = here
        End Try
    End Sub

    Private Function MedicTemplate() As String
        Return Template("medic", "table print", "text text3", "text text4", "text text6", "text text8", "text text2",
                        "subreport rep2", "table print", "text text7", "text text9", "text text11", "end")
    End Function

    Private Function MedicRow(f11 As String) As Dictionary(Of String, Object)
        Dim row = Enumerable.Range(12, 7).Concat({2}).ToDictionary(Function(i) "f" & i, Function(i) CObj("v" & i))
        row("f10") = "medic file"
        row("f11") = f11
        Return row
    End Function

    <Fact>
    Public Sub MedicalReport_StoresThePhotoAndPrintsTheRecord()
        Dim con = PrintTable("med", "lan-server.example", MedicRow(Picture("z9.png")))
        Dim record = Assert.Single(Printed(Sub() Call New ReportPrinter().prn_medic("med", MedicTemplate(), "lan-server.example", "pw")))
        Dim photo = Rows(con).Single(Function(r) "medic ph".Equals(r("f10")))
        Assert.True(IsPng(photo("photo")))
        AssertHolds(record, "table print server= database=med user=sa password=pw", dialogLine, "text text3 v12", "text text4 v17", "text text6 v18", "text text8 v13", "text text2 v2",
                    "  table print server= database=med user=sa password=pw", "  text text7 v14", "  text text9 v15", "  text text11 v16")
    End Sub

    Private Const dialogLine As String = "copies 2 collated False pages 0-0"

    <Fact>
    Public Sub MissingPicture_LeavesNoPhotoRowAndStillPrints()
        Dim old As New Dictionary(Of String, Object) From {{"f10", "medic ph"}}
        Dim con = PrintTable("med", "lan-server.example", MedicRow(Path.Combine(work, "absent.png")), old)
        Dim record = Assert.Single(Printed(Sub() Call New ReportPrinter().prn_medic("med", MedicTemplate(), "lan-server.example", "pw")))
        Assert.DoesNotContain(Rows(con), Function(r) "medic ph".Equals(r("f10")))
        AssertHolds(record, "text text3 v12")
    End Sub

    <Fact>
    Public Sub JobOrder_StoresEachRowsPhotoAndPrintsTheLastRow()
        Dim row = Function(n As String, f13 As Object) Enumerable.Range(1, 8).Concat({15}).ToDictionary(Function(i) "f" & i, Function(i) CObj(n & i)).Concat({New KeyValuePair(Of String, Object)("f13", f13)}).ToDictionary(Function(p) p.Key, Function(p) p.Value)
        Dim con = PrintTable("jobs", "lan-server.example", row("a", Picture("z10.png")), row("b", DBNull.Value))
        Dim rpt = Template("photo", "table print", "text text13", "text text14", "text text15", "text text16", "text text17", "text text18", "text text2", "text text25")
        Dim record = Assert.Single(Printed(Sub() Call New ReportPrinter().prn_photo("jobs", rpt, "lan-server.example")))
        Dim stored = Rows(con)
        Assert.True(IsPng(stored(0)("photo")))
        Assert.IsType(Of DBNull)(stored(1)("photo"))
        AssertHolds(record, "table print server= database=jobs user=sa password=YOUR_PASSWORD", dialogLine, "text text13 b1", "text text14 b4", "text text15 b2",
                    "text text16 b3", "text text17 b5", "text text18 b6", "text text25 b15 ", "text text2 امر شغل رقم ( b8  )")
    End Sub

    <Fact>
    Public Sub QrCode_WritesABmpThatDecodesToTheText()
        Dim file = Path.Combine(work, "qr.png")
        Call New ReportPrinter().print_qr("ZalneTor " & tag, file)
        Assert.Equal("BM", System.Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(file), 0, 2))
        Using picture As New Bitmap(file)
            Assert.Equal("ZalneTor " & tag, New ZXing.BarcodeReader().Decode(picture).Text)
        End Using
    End Sub

    <Fact>
    Public Sub CachedReport_CreatesCrystalReport1WithItsTemplatesSections()
        Dim report = Assert.IsType(Of CrystalReport1)(New CachedCrystalReport1().CreateReport())
        Assert.Equal({"Section1", "Section2", "Section3", "Section4", "Section5"},
                     {report.Section1.Name, report.Section2.Name, report.Section3.Name, report.Section4.Name, report.Section5.Name})
    End Sub
End Class
