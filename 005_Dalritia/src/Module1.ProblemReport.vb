' Builds and uploads a problem report. It captures the primary screen into err_cap and shows the
' err_desc dialog, then writes the entered text to files. Over a SQL Server connection it shrinks
' the database log and, when data was chosen, backs the database up into err_cap. The chosen items
' are added one at a time to a single err.rar by an external archiver. That archive is renamed to
' a name built from the program name, fcust, fprg, the time, the aname value and the dialog text,
' then uploaded through the uploade_f dialog and renamed on the server. The outcome, or the text
' of any error trapped before the upload, goes as a fixed-length record to send_us.dat, while
' result.dat holds a status text during the upload and is blanked afterwards.
Imports System.IO
Imports Dalritia.clsCRC_32
Imports System.security.cryptography
Imports System.Text
Imports System.Net
Imports System.Management
Imports System.Data.OleDb
Imports System.Threading
Imports Tmkfun.Class1

Partial Module Module1


    ''' <summary>
    ''' Runs once per report from top to bottom. The handler set below covers every step up to the
    ''' upload, and after that point failures reach the caller.
    ''' </summary>
    Public Sub send_err()
        Dim tmp_dir As String
        Dim ff As Integer
        Dim edition As String
        Dim err_f As String
        Dim err_d As String
        Dim frm_name As String
        Dim result_dat As xresult_txt

        Dim send_us_dat As String
        Dim tosend_dat As String
        Dim acc_no As String
        Dim com As String
        Dim cnn2
        Dim rs2 As ADODB.Recordset
        Dim short_program_files As String
        Dim prg_name As String
        Dim x_dir As String
        Dim z_dir As String
        Dim shellFile As Integer
        Dim reto As Object
        Dim Batfile As String
        Dim title_file As String

        Dim X_NAME As String
        Dim rarf As String
        Dim x_ext As String
        Dim pos1 As Integer
        Dim poss As Integer

        Dim p_tsk_Server As String
        Dim p_tsk_User As String
        Dim p_tsk_Pass As String
        Dim Rename As String

        Dim zar_err As String
        Dim zar_data As String
        Dim zar_log As String
        Dim file_path As String
        Dim archive_name As String
        Dim archive_extension As String
        Dim prg_no As Short
        Dim type_1A As ztype
        Dim bsize As Long
        Dim PB As Long
        Dim ptr As Integer
        Dim ftp_file As String
        Dim ext_exe As String
        Dim loc_fold As String
        Dim tmp_log1 As String
        Dim cnn As Object

        Dim server_name As String
        Dim data_base As String
        Dim backslash_position As Integer
        Dim name_dat As String
        Dim name_log As String
        Dim PP As String
        Dim name_file As String
        Dim just_name As String
        Dim db_id As Integer
        Dim BK_PATH As String

        Dim just_ip As String

        ' These module fields are read back after err_desc closes, so they are reset first to keep
        ' a previous report's choices from carrying over.
        xerr_add = ""
        xerr_desc = ""
        xAtt_pict = 0
        xAtt_data = 0
        xCont = 0

        On Error GoTo errLabel



        Dim destFilName As String
        Dim bm As Bitmap
        Dim G As Graphics
        Dim destFilNamedata As String
        Dim strHostName As String
        Dim dr As Data.OleDb.OleDbDataReader
        Dim P As System.Text.StringBuilder
        Dim rt As Integer
        Dim Tmp_fff As String = ""


        Dim xpp As String, msg1 As String, msg2 As String

        Dim PPP As Integer, em As String

        Dim strbh4 As String
        Dim xdir11 As String


        Dim srr As System.IO.StreamWriter
        Dim xh As String
        Dim zip_path As String
        Dim program_files As String




        ' err_cap under the application folder holds every file of the report and is created on
        ' first use.
        tmp_dir = My.Application.Info.DirectoryPath & "\err_cap"
        If System.IO.Directory.Exists(tmp_dir) Then
        Else
            System.IO.Directory.CreateDirectory(tmp_dir)
        End If
        write_log(tmp_dir)
        ' Fixed names are removed first so that the text files, which are opened for append below,
        ' start empty for this report.
        destFilName = tmp_dir & "\err_pict.png"
        If System.IO.File.Exists(destFilName) = True Then
            System.IO.File.Delete(destFilName)
        End If
        Dim result_txt As xresult_txt
        Dim tmp_txt As String
        tmp_txt = tmp_dir & "\err_desc.txt"
        If System.IO.File.Exists(tmp_txt) = True Then
            System.IO.File.Delete(tmp_txt)
        End If
        title_file = tmp_dir & "\err_title.txt"
        If System.IO.File.Exists(title_file) = True Then
            System.IO.File.Delete(title_file)
        End If

        ' Kill raises an error when no file matches, so errors are ignored for these two deletions
        ' only. Clearing *.rar matters because the archiver's add command appends to an existing
        ' err.rar, and clearing *.dat keeps BACKUP from appending to an earlier backup set in the
        ' same file.
        On Error Resume Next
        Kill(tmp_dir & "\*.dat")
        Kill(tmp_dir & "\*.rar")
        On Error GoTo errLabel

        ' Captures the primary screen at its full size into a bitmap, copying from the top-left
        ' corner.
        bm = New Bitmap(My.Computer.Screen.Bounds.Width, _
                        My.Computer.Screen.Bounds.Height)
        G = Graphics.FromImage(bm)

        G.CopyFromScreen(New Point(0, 0), New Point(0, 0), New Size(My.Computer.Screen.Bounds.Width, _
                           My.Computer.Screen.Bounds.Height))

        G.Save()



        ' GDI+ opens the path itself, which MONO_IOMAP doesn't map: / for \ (Windows takes both).
        bm.Save(Replace(tmp_dir & "\err_pict.png", "\", "/"), System.Drawing.Imaging.ImageFormat.Png)
        G.Dispose() : bm.Dispose()
        ' bian3.FIL is opened as a random-access file whose record length is that of a Short, so
        ' record 1 yields the program number.
        ff = FreeFile()
        FileOpen(ff, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(prg_no))
        FileGet(ff, prg_no, 1)
        FileClose(ff)

        ff = FreeFile()
        ' Str puts a leading space before non-negative numbers, hence the Trim, so prg_no 0 opens
        ' datacon1.stk. Its first ztype-sized record holds the encoded database, server and IP
        ' fields.
        FileOpen(ff, My.Application.Info.DirectoryPath & "\datacon" & Trim(Str(prg_no + 1)) & ".stk", OpenMode.Random, , , Len(type_1A))
        FileGet(ff, type_1A, 1)
        FileClose(ff)

        data_base = decod_txt(Trim(type_1A.xdata))
        server_name = decod_txt(Trim(type_1A.xserver))
        just_ip = decod_txt(Trim(type_1A.xip))
        ' Only the instance part of the stored server name is kept and joined to the IP. For
        ' example, xserver HOST\SQL1 with xip value N gives N\SQL1, and with no backslash the IP
        ' alone is used.
        If InStr(1, Trim(server_name), "\") > 0 Then
            backslash_position = InStr(1, Trim(server_name), "\")
            just_name = Mid(Trim(server_name), backslash_position, Len(Trim(server_name)) - backslash_position + 1)
        Else
            just_name = ""
        End If
        server_name = Trim(just_ip) & just_name

        strHostName = System.Net.Dns.GetHostName
        ' xd_up is 1 only when this machine's host name equals the derived server name, compared
        ' trimmed and case-insensitively. A name with an instance part never matches.
        If Trim(UCase(strHostName)) <> Trim(UCase(server_name)) Then
            err_desc.xd_up = 0
        Else
            err_desc.xd_up = 1
        End If

        ' Shown modally. If xCont is 1 afterwards, End stops the whole program at once.
        err_desc.ShowDialog()
        If xCont = 1 Then
            End
        End If

        write_log("1")
        ' The description file is written only when text was entered, while the title file below
        ' is always written, even when empty.
        If xerr_desc <> "" Then
            Dim xwrite7 As IO.StreamWriter = New IO.StreamWriter(tmp_txt, True)
            ' Write the string to the file.
            xwrite7.WriteLine(xerr_desc)

            ' Close the file.
            xwrite7.Close()
        End If

        Dim xwrite8 As IO.StreamWriter = New IO.StreamWriter(title_file, True)
        ' Write the string to the file.
        xwrite8.WriteLine(xerr_add)

        ' Close the file.
        xwrite8.Close()

        cnn = New ADODB.Connection
        ' A client-side cursor. A timeout of 0 removes the limit, since BACKUP and SHRINKFILE
        ' can run long.
        cnn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        cnn.CommandTimeout = 0
        rs2 = New ADODB.Recordset
        write_log(data_base)
        write_log(server_name)
        server_name = Trim(server_name)
        ' sa_pass runs before xpass_net is put into the connection string below.
        sa_pass()
        ' A trailing C or c is dropped, so N\SQL1C becomes N\SQL1. An empty name makes Substring
        ' raise, which lands in errLabel.
        If UCase(server_name.Substring(server_name.Length - 1, 1)) = "C" Then
            server_name = Mid(Trim(server_name), 1, Len(Trim(server_name)) - 1)
        Else
        End If


        ' Connects as sa through SQLOLEDB, and every later statement uses this one connection.
        cnn.Open("Provider=SQLOLEDB.1;Password=" & xpass_net & ";Persist Security Info=True;User ID=sa;Initial Catalog= " & Trim(data_base) & ";Data Source=" & Trim(server_name))
        rs2.Open("select * from basic", cnn)
        ' The first 20 characters of aname in the first row of basic feed the archive name.
        just_name = Left(Trim(rs2.Fields("aname").Value), 20)
        rs2.Close()
        write_log("2")
        ' Quotes are doubled so the name stays one SQL literal. database_id then selects the row
        ' with file_id 2 in sys.master_files, which is the database's log file.
        rs2.Open("select * from sys.databases where name='" & Replace(Trim(data_base), "'", "''") & "'", cnn)
        db_id = Trim(rs2.Fields("database_id").Value)
        rs2.Close()


        rs2.Open("select * from SYS.MASTER_FILES where database_id =" & db_id & " AND file_id =2", cnn)
        name_log = Trim(rs2.Fields("Name").Value)
        ' Switches to the database, sets simple recovery and shrinks the log file toward 1 MB. ]
        ' is doubled inside bracketed names and ' inside N'...' literals.
        cnn.Execute("use [" & Replace(data_base, "]", "]]") & "]")
        cnn.Execute("ALTER DATABASE [" & Replace(data_base, "]", "]]") & "] SET RECOVERY SIMPLE WITH NO_WAIT")
        cnn.Execute("DBCC SHRINKFILE(N'" & Replace(name_log, "'", "''") & "' , 1)")
        rs2.Close()

        ' Dots and underscores, plus slashes and hyphens from the dialog title and aname, are
        ' stripped so these pieces add no path separators or extra dots to the archive name built
        ' next.
        prg_name = get_prgname(prg_no + 1, 1)
        prg_name = prg_name.Replace(".", "")
        prg_name = prg_name.Replace("_", "")
        xerr_add = xerr_add.Replace(".", "")
        xerr_add = xerr_add.Replace("_", "")
        xerr_add = xerr_add.Replace("/", "")
        xerr_add = xerr_add.Replace("-", "")
        just_name = just_name.Replace(".", "")
        just_name = just_name.Replace("_", "")
        just_name = just_name.Replace("/", "")
        just_name = just_name.Replace("-", "")


        ' The name reads xxx-Tmk-<program>-<fcust>-<fprg>-<yy-MM-dd>-<h-mm
        ' AM/PM>-<aname>=<title>_<xsugg>.rar. zar_err is the same name without its first four
        ' characters, xxx-, and is the name the file gets on the server.
        rarf = "xxx-Tmk-" & prg_name & "-" & Trim(Str(fcust)) & "-" & Trim(Str(fprg)) & "-" & Format(Now.Date, "yy-MM-dd-") & TimeOfDay.ToString("h-mm tt") & "-" & Trim(just_name) & "=" & xerr_add & "_" & xsugg & ".rar"
        zar_err = Mid(rarf, 5)
        X_NAME = tmp_dir & "\" & rarf
        write_log("3")
        ' Runs only when a data attachment was chosen, and backs the database up to
        ' err_cap\<database>.dat. zar_data, name_dat and the new just_name are timestamped
        ' variants of that name.
        If xAtt_data = 1 Then
            write_log("----   3")
            On Error GoTo errLabel
            zar_data = tmp_dir & "\" & Trim(data_base) & "-" & Trim(just_name) & "-" & Format(Now.Date, "yy-MM-dd-") & TimeOfDay.ToString("h-mm tt") & ".dat"
            tosend_dat = tmp_dir & "\" & Trim(data_base) & ".dat"
            name_dat = tmp_dir & "\" & Trim(data_base) & "-" & Trim(just_name) & "-" & Format(Now.Date, "yy-MM-dd-") & TimeOfDay.ToString("h-mm tt") & ".dat"
            just_name = Trim(data_base) & "-" & Trim(just_name) & "-" & Format(Now.Date, "yy-MM-dd-") & TimeOfDay.ToString("h-mm tt") & ".rar"
            ' SERVERPROPERTY('Edition') picks the backup form: Enterprise Edition gets WITH
            ' COMPRESSION and every other edition a plain full backup. The DISK path is opened by
            ' the SQL Server service, so it is resolved on the server machine.
            rs2.Open("select SERVERPROPERTY('MachineName')as 'Host Name',SERVERPROPERTY('ServerName') as 'Instance Name' ,SERVERPROPERTY('IsClustered') as 'Cluster' ,SERVERPROPERTY('Edition') as 'Edition',SERVERPROPERTY('ProductVersion') as 'version',SERVERPROPERTY('Productlevel') as 'Service Pack',SERVERPROPERTY('LicenseType') as 'LicenseType' ,SERVERPROPERTY('NumLicenses') as 'NumLicenses'", cnn)
            write_log("----   3333 " & Tmp_fff)


            edition = rs2.Fields("Edition").Value

            rs2.Close()

            If InStr(1, edition, "Enterprise Edition") Then
                write_log(data_base & " -- 1114")
                write_log(tosend_dat & " -- 1114")
                cnn.Execute("BACKUP Database [" & Replace(Trim(data_base), "]", "]]") & "] to DISK = '" & Replace(tosend_dat, "'", "''") & "' with COMPRESSION ")
                write_log("444")
            Else
                write_log(data_base & " -- 2222224")
                write_log(tosend_dat & " -- 2222224")
                write_log("2222224")
                cnn.Execute("BACKUP Database [" & Replace(Trim(data_base), "]", "]]") & "] to DISK = '" & Replace(tosend_dat, "'", "''") & "' ")
                write_log("257114")
            End If

            write_log("4")
        End If
        cnn.Close()
        write_log("----- 4")

        ' With no description, data, picture, extra file or video chosen, nothing is sent and the
        ' program ends.
        If xerr_desc = "" And xAtt_data = 0 And xAtt_pict = 0 And xExt_file = "" And xatt_vidio = 0 Then
            End
        End If
        write_log("=============   4")

        ' The archiver command lines do not quote paths, so each path is first turned by
        ' GetShortPathName into its short form in a 256-character buffer.
        P = New System.Text.StringBuilder(256)
        Dim strP As Process
        strP = New Process
        P = New System.Text.StringBuilder(256)
        GetShortPathName(tmp_dir, P, P.Capacity)


        ' Every item goes into err_cap\err.rar, which is renamed at the end.
        Tmp_fff = P.ToString & "\data.rar"
        zip_path = P.ToString & "\err.rar"

        write_log(tmp_dir)
        write_log(zip_path)
        ' When Dir finds no archiver under the ProgramFiles folder, C:\Program Files is used
        ' instead, and a trailing backslash is then ensured before the archiver's relative path is
        ' appended.
        program_files = Environ("ProgramFiles")
        Dim file_er As String
        file_er = Dir(program_files & "\winrar\rar.exe")
        If file_er = "" Then
            program_files = "C:\Program Files"
        End If


        write_log(program_files)
        program_files = IIf(Right(program_files, 1) = "\", program_files, program_files & "\")


        P = New System.Text.StringBuilder(256)
        GetShortPathName(program_files, P, P.Capacity)
        short_program_files = P.ToString
        write_log("5")
        ' Each Shell call hides the archiver window and waits for it to exit. The a command adds
        ' to the archive, and -ep stores each entry without its folder path.
        If xAtt_data = 1 Then
            P = New System.Text.StringBuilder(256)
            GetShortPathName(tosend_dat, P, P.Capacity)
            ftp_file = P.ToString
            write_log("8---" & ftp_file)
            write_log(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & ftp_file)
            ff = Shell(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & ftp_file, vbHide, True)
            write_log("8---")
            Dim finfo1 As FileInfo

            ' Waits until err.rar stops growing by sampling its length every second and stopping
            ' when two samples in a row match. For lengths 100, 250, 250 there are two passes: the
            ' first keeps bsize at 100 and reads 250, the second sets bsize to 250 and reads 250
            ' again. PB starts at 0, so an empty archive skips the wait.
            finfo1 = New FileInfo(zip_path)
            bsize = finfo1.Length
            ptr = 0
            Do While PB <> bsize
                If ptr = 0 Then
                Else
                    bsize = PB
                End If
                Thread.Sleep(1000)
                finfo1 = New FileInfo(zip_path)
                PB = finfo1.Length
                ptr = ptr + 1
            Loop


        End If
        ' A fixed 10-second pause follows this add and each later one.
        If xAtt_pict <> 0 Then

            write_log(destFilName)
            GetShortPathName(destFilName, P, P.Capacity)
            ftp_file = P.ToString
            write_log(ftp_file)
            write_log(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & ftp_file)
            ff = Shell(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & ftp_file, vbHide, True)
            Thread.Sleep(10000)
        End If
        ' The application's whole logs folder is always added, whatever was chosen in the dialog.
        P = New System.Text.StringBuilder(256)
        GetShortPathName(My.Application.Info.DirectoryPath, P, P.Capacity)

        tmp_log1 = P.ToString
        tmp_log1 &= "\logs\"


        write_log(tmp_log1)
        write_log(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & tmp_log1)
        ff = Shell(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & tmp_log1, vbHide, True)
        Thread.Sleep(10000)

        write_log("6")
        P = New System.Text.StringBuilder(256)
        ' The extra file chosen in the dialog and AVI\tmk_avi.avi are added only when selected.
        If xExt_file <> "" Then
            GetShortPathName(xExt_file, P, P.Capacity)
            ftp_file = P.ToString
            ff = Shell(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & ftp_file, vbHide, True)
            Thread.Sleep(10000)
        End If
        P = New System.Text.StringBuilder(256)
        If xatt_vidio = 1 Then
            xdir11 = My.Application.Info.DirectoryPath & "\AVI\tmk_avi.avi"
            GetShortPathName(xdir11, P, P.Capacity)
            ftp_file = P.ToString
            ff = Shell(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & ftp_file, vbHide, True)
            Thread.Sleep(10000)
        End If

        write_log("7")
        ' The description file is added only when it was written above, and the title file is
        ' always added last.
        If xerr_desc <> "" Then
            P = New System.Text.StringBuilder(256)
            GetShortPathName(tmp_txt, P, P.Capacity)
            ftp_file = P.ToString
            ff = Shell(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & ftp_file, vbHide, True)
            Thread.Sleep(10000)
        End If
        write_log("8")
        P = New System.Text.StringBuilder(256)
        GetShortPathName(title_file, P, P.Capacity)
        ftp_file = P.ToString
        ff = Shell(short_program_files & "winrar\rar.exe a -ep " & zip_path & " " & ftp_file, vbHide, True)
        Thread.Sleep(10000)


        write_log("9")

        write_log(zip_path)
        write_log(rarf)

        ' err.rar is renamed in place to rarf, so X_NAME (err_cap\rarf) now names the finished
        ' archive.
        My.Computer.FileSystem.RenameFile(zip_path, rarf)
        file_path = My.Application.Info.DirectoryPath
        ' archive_extension runs from the first dot of the file name to its end, so Tmk-A=B_C.rar
        ' gives .rar, but a dot earlier in the name, such as one in xsugg, moves its start.
        archive_name = Mid(X_NAME, InStrRev(X_NAME, "\") + 1)
        pos1 = InStr(archive_name, ".")
        archive_extension = Right(archive_name, Len(archive_name) - pos1 + 1)
        write_log("10")


        ' The handler is off from here on, so a failure in the upload or rename goes to the caller
        ' instead of into send_us.dat.
        On Error GoTo 0
        Dim ftp_client As Tmkfun.Class1

        ftp_client = New Tmkfun.Class1
        ' result.dat holds this status text as one fixed-length record while the upload runs, and
        ' is blanked when it ends.
        result_txt.xpath = "جاري رقع المشكله"
        ff = FreeFile()
        FileOpen(ff, file_path & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))
        FilePut(ff, result_txt, 1)
        FileClose(ff)
        '*****FTP_ADD


        Emp_tsk_Server = tmk_server & "/EMP_tasks"
        Emp_tsk_User = tmk_user
        Emp_tsk_Pass = tmk_pass
        PFtpLink = Emp_tsk_Server
        pUName = Emp_tsk_User
        pPWD = Emp_tsk_Pass
        pCompleteLocalPath = X_NAME
        pnew_name = rarf

        write_log("11")


        uploade_f.xstr_l = "جاري رفع المشكله"
        uploade_f.ShowDialog()
        Dim rename_result As String
        ' The uploaded file is renamed on the server from rarf to zar_err, which drops the xxx-
        ' prefix. The user sees a confirmation only when the result is the string True.
        rename_result = RenameFileOnServer(Emp_tsk_Server, rarf, zar_err, Emp_tsk_User, Emp_tsk_Pass)
        If rename_result = "True" Then
            MsgBox("تم  رفع المشكله")
        End If

        ' xdown_d alone picks the status text written to send_us.dat, whatever the rename
        ' returned.
        If xdown_d Then

            result_txt.xpath = "تم  رفع المشكله"

            ff = FreeFile()
            FileOpen(ff, file_path & "\send_us.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))
            FilePut(ff, result_txt, 1)
            FileClose(ff)
            write_log("تم  رفع المشكله")
        Else

            result_txt.xpath = "فشل رفع المشكله .. نرجو اعادة المحاولة"

            ff = FreeFile()
            FileOpen(ff, file_path & "\send_us.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))
            FilePut(ff, result_txt, 1)
            FileClose(ff)
            write_log("فشل رفع المشكله .. نرجو اعادة المحاولة")


        End If

        ' Blanking result.dat marks the end of the upload.
        result_txt.xpath = "  "


        ff = FreeFile()
        FileOpen(ff, file_path & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))
        FilePut(ff, result_txt, 1)
        FileClose(ff)

        write_log("End send Us")
        Exit Sub

' The error text is logged and written to send_us.dat, in place of the report's outcome.
errLabel:
        result_txt.xpath = Err.Description
        write_log("send err --- " & result_txt.xpath)
        ' Files already made in err_cap stay there, and the next report clears them at its start.
        ff = FreeFile()
        FileOpen(ff, My.Application.Info.DirectoryPath & "\send_us.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))
        FilePut(ff, result_txt, 1)
        FileClose(ff)

    End Sub


End Module
