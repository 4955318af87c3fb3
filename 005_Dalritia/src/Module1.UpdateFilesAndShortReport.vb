' Fetches files from remote servers, checks an FTP directory for newer update packages, and builds
' and uploads a problem report. down_sec downloads one file over HTTP-style WebClient into a local
' folder. get_file lists an FTP directory and passes the first matching entry to
' tmkfun.Class1.down_file. get_update and get_updateT scan the listing at Upd_Server for the entry
' with the latest embedded timestamp and leave it in the shared up_file and xu_date; they differ
' in what they compare that entry against. send_errNN captures the screen, reads connection
' settings from local record files, collects the report through dialogs that fill the public
' xerr_* and xAtt_* fields, and archives the chosen parts. It then uploads the archive through a
' dialog that reads the public p* fields, renames it on the server, and records the outcome in
' send_us.dat.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Net
Imports System.Text

Module Module1
    ''' <summary>
    ''' send_errNN resets xerr_add, xerr_desc, xAtt_pict, xAtt_data and xCont before showing
    ''' err_desc and reads them after it closes. xCont = 1 ends the program, a nonzero xAtt_pict
    ''' adds the screenshot, and xerr_add and xsugg become part of the archive name.
    ''' </summary>
    Public xerr_add As String, xCont As Integer, xAtt_pict As Integer, xAtt_data As Integer, xsugg As Integer
    ''' <summary>
    ''' up_file is cleared by get_file and set by get_update and get_updateT to the latest matching
    ''' listing entry; PFtpLink is set by send_errNN just before the upload dialog opens.
    ''' </summary>
    Public up_file As String, PFtpLink As String
    ''' <summary>
    ''' send_errNN sets these to the archive's local path, its upload name and the report server's
    ''' credentials right before the modal upload dialog.
    ''' </summary>
    Public pCompleteLocalPath As String, pnew_name As String, pUName As String, pPWD As String
    ''' <summary>
    ''' Both values go into the report archive's file name in send_errNN.
    ''' </summary>
    Public fcust As Integer, fprg As Integer
    ''' <summary>
    ''' Holds the latest timestamp found by the last listing scan; it is 1/1/2004 when no entry beat
    ''' that floor.
    ''' </summary>
    Dim xu_date As Date
    ''' <summary>
    ''' A non-empty xerr_desc is written to err_desc.txt and archived; xdown_d is read after the
    ''' upload dialog to choose which outcome text goes into send_us.dat.
    ''' </summary>
    Public xerr_desc As String, xdown_d As Boolean
    ''' <summary>
    ''' Upd_Server is the listing URL for both update checks, but only get_updateT uses Upd_User and
    ''' Upd_Pass; get_update takes its credentials as parameters.
    ''' </summary>
    Public Upd_User As String, Upd_Pass As String, Upd_Server As String
    Public Emp_tsk_User As String, Emp_tsk_Pass As String, Emp_tsk_Server As String
    ''' <summary>
    ''' send_errNN builds the report upload target from these: server plus "/EMP_tasks", with the
    ''' same user and password.
    ''' </summary>
    Public tmk_pass As String, tmk_userT As String, tmk_serverT As String

    '''''''''''''''''''''''''''''
    'For 16 Bit - DOS filenames: 
    '''''''''''''''''''''''''''''

    Declare Auto Function GetShortPathName Lib "kernel32.dll" (ByVal _
    lpszLongPath As String, ByVal lpszShortPath As System.Text.StringBuilder, _
    ByVal cchBuffer As Integer) As Integer

    ''' <summary>
    ''' Downloads zserver &amp; "/" &amp; xsec_f into memory and writes it to down_p &amp; xsec_f.
    ''' No separator is added, so down_p "C:\tmp\" with xsec_f "a.dat" gives C:\tmp\a.dat. Any
    ''' exception, whether from the network, login or file system, is logged and returns False;
    ''' success returns True.
    ''' </summary>
    Function down_sec(ByVal xsec_f As String, ByVal down_p As String, yuser As String, ypass As String, zserver As String) As Boolean

        Dim myRequest As Net.WebClient = New Net.WebClient

        write_log("down_sec  " & "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX" & " ")

        ' Get the object used to communicate with the server.
        Dim myProxy As System.Net.WebProxy = _
          System.Net.WebProxy.GetDefaultProxy()
        myRequest.Proxy = myProxy


        myRequest.Credentials = New System.Net.NetworkCredential(yuser, ypass)
        Try
            Dim result As Byte() _
              = myRequest.DownloadData(zserver & "/" & xsec_f)

            ' File.Create overwrites an existing file of the same name; the whole payload is
            ' already in memory at this point.
            Dim str As FileStream = File.Create(down_p & xsec_f)

            str.Write(result, 0, result.Length)
            str.Close()

        Catch exception As System.Exception
            write_log("Down Sec --  " & exception.Message)
            Return False
        End Try
        Return True


    End Function

    ''' <summary>
    ''' Lists xsvr in detail form, finds the first line containing xfile case-insensitively, and
    ''' downloads that name through down_file with the same server and credentials into path.
    ''' Returns down_file's result, or False when no line matches. A runtime error after On Error is
    ''' logged and falls out with the Boolean default, False.
    ''' </summary>
    Function get_file(ByVal xsvr As String, ByVal xuser As String, ByVal xpass As String, ByVal yt As String, path As String, xfile As String) As Boolean


        Dim xd_line() As String
        ' Clears the shared up_file as a side effect, even though this function never sets it.
        up_file = ""

        Dim read_f As Boolean

        Dim ftpRequest As FtpWebRequest = FtpWebRequest.Create(xsvr)


        Dim reader As StreamReader
        write_log("get_file --  " & "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX" & " ")
        ' Get the object used to communicate with the server.
        Dim myProxy As System.Net.WebProxy = _
          System.Net.WebProxy.GetDefaultProxy()
        ftpRequest.Proxy = myProxy


        ftpRequest.Credentials = New _
            Net.NetworkCredential(xuser, xpass)
        ftpRequest.Method = Net.WebRequestMethods.Ftp.ListDirectoryDetails
        ' Errors raised above this point, such as a bad URI in Create, propagate to the caller;
        ' from here on they are logged instead.
        On Error GoTo log_error

        Dim response As Net.FtpWebResponse = ftpRequest.GetResponse()
        Dim responseStream As Stream = response.GetResponseStream()

        reader = New StreamReader(responseStream)

        Dim readline As String
        Dim xyt As String = yt
        Dim listing_line As String
        Dim xxf_name As String
        Dim name_length As Integer, match_position As Integer

        name_length = Len(xfile)

        Dim d_time As Date = #1/1/2004#

        read_f = False
        Do
            readline = reader.ReadLine

            ' ReadLine returns Nothing at end of stream, and Len(Nothing) is 0, so both the end of
            ' the listing and any blank line stop the scan.
            If Len(readline) < 1 Then Exit Do

            ' ReadLine has already removed the line break, so this split normally yields a single
            ' element.
            xd_line = Split(readline, vbCrLf)

            For iyy = 0 To UBound(xd_line)

                If Len(xd_line(iyy)) > 0 Then

                    listing_line = xd_line(iyy)

                    match_position = InStr(1, UCase(listing_line), UCase(xfile))


                    If match_position > 0 Then

                        ' Takes exactly Len(xfile) characters from the match and keeps the
                        ' server's casing for the download name. Because matching is by substring,
                        ' a line for "old_data.zip" also matches xfile "data.zip" and yields
                        ' "data.zip".
                        xxf_name = Mid(listing_line, match_position, name_length)


                        If UCase(xxf_name) = UCase(xfile) Then

                            If New tmkfun.Class1().down_file(xsvr, xxf_name, path, xuser, xpass) Then read_f = True Else read_f = False
                            ' The first match ends the scan; later lines are never examined.
                            GoTo out2


                        End If

                    End If

                End If


            Next


        Loop
out2:

        reader.Close()

        response.Close()

        Return read_f

log_error:
        write_log("get_file -- " & Err.Description)


    End Function


    ''' <summary>
    ''' Scans the Upd_Server listing for lines containing yt and keeps the entry with the latest
    ''' timestamp parsed from its name in up_file and xu_date. It then reads a version date from
    ''' d:\stk\&lt;program&gt;-ver.txt. The bare name is returned when the listing is newer;
    ''' otherwise the name is returned prefixed with "XXX". On any error, it logs and returns "XXX"
    ''' &amp; up_file.
    ''' </summary>
    Function get_update(ByVal yt As String, path As String, prg As Integer, xuser_ As String, xpass As String) As String

        'Load begin file
        Dim old_nfile As String
        Dim xxver As ver_no, xver As Date
        Dim xmess As String

        ' Covers the parsing too, so a single entry with a non-numeric date field aborts the whole
        ' scan.
        On Error GoTo log_error


        Dim ftpRequest As FtpWebRequest = FtpWebRequest.Create(Upd_Server)


        Dim reader As StreamReader

        ' Get the object used to communicate with the server.
        Dim myProxy As System.Net.WebProxy = _
          System.Net.WebProxy.GetDefaultProxy()
        ftpRequest.Proxy = myProxy


        ftpRequest.Credentials = New _
            Net.NetworkCredential(xuser_, xpass)
        ftpRequest.Method = Net.WebRequestMethods.Ftp.ListDirectoryDetails


        Dim response As Net.FtpWebResponse = ftpRequest.GetResponse()
        Dim responseStream As Stream = response.GetResponseStream()

        reader = New StreamReader(responseStream)

        Dim readline As String
        Dim mydate As Date
        Dim mytime As Date
        Dim mydatetime As Date
        Dim year As Integer, month As Integer, day As Integer
        Dim Hours As Integer, Minutes As Integer
        Dim xyear As String, xmonth As String, xday As String
        Dim xHours As String, xMinutes As String
        Dim listing_line As String

        Dim prefix_length As Integer, match_position As Integer, seconds As Integer

        prefix_length = Len(yt)
        ' Entries at or before this floor are never chosen. up_file is not reset in this function,
        ' so when nothing qualifies it keeps the value left by an earlier call.
        Dim d_time As Date = #1/1/2004#
        Do

            readline = reader.ReadLine

            If Len(readline) < 1 Then Exit Do

            Dim xd_line() As String = Split(readline, vbCrLf)


            For iyy = 0 To UBound(xd_line)

                If Len(xd_line(iyy)) > 0 Then

                    listing_line = xd_line(iyy)

                    If InStr(UCase(listing_line), UCase(yt)) > 0 Then

                        match_position = InStr(1, UCase(listing_line), UCase(yt))
                        ' The entry name is taken as 28 characters after the prefix; with yt
                        ' "upd_", that is 32 characters from the match. Mid returns whatever is
                        ' left if the line is shorter.
                        old_nfile = Mid(listing_line, match_position, 28 + prefix_length)



                        ' Fixed layout after the prefix: yyyy?MM?dd?hh?mm with one separator
                        ' character each. With Len(yt) = 4, the year is characters 5-8, the month
                        ' 10-11, the day 13-14, the hour 16-17 and the minute 19-20. A non-numeric
                        ' field makes CInt fail and jumps to log_error.
                        xyear = Mid(Trim(old_nfile), prefix_length + 1, 4)
                        xmonth = Mid(Trim(old_nfile), prefix_length + 6, 2)
                        xday = Mid(Trim(old_nfile), prefix_length + 9, 2)
                        xHours = Mid(Trim(old_nfile), prefix_length + 12, 2)
                        xMinutes = Mid(Trim(old_nfile), prefix_length + 15, 2)

                        year = CInt(xyear)
                        month = CInt(xmonth)
                        day = CInt(xday)
                        Hours = CInt(xHours)
                        Minutes = CInt(xMinutes)


                        mydate = DateSerial(year, month, day)
                        ' seconds is never assigned, so it is always 0.
                        mytime = TimeSerial(Hours, Minutes, seconds)
                        ' The date and time are joined as text and converted back to a Date, so
                        ' the result goes through the current culture's date format.
                        mydatetime = mydate & " " & mytime

                        ' The comparison is strict, so when two entries have the same timestamp,
                        ' the one listed first is kept.
                        If mydatetime > d_time Then

                            d_time = mydatetime

                            up_file = old_nfile

                        End If

                    End If

                End If


            Next

        Loop

        xu_date = d_time

        Dim strPath As String
        Dim fileNumber As Integer
        strPath = path

        If Right(strPath, 1) <> "\" Then strPath = Trim(strPath & "\")
        strPath = strPath


        fileNumber = FreeFile()

        'Load version
        Dim program_name As String
        ' The program name chosen by prg selects which version file is read.
        program_name = get_prgname(CInt(Trim(Str(prg))), 1)

        ' Without a version file, xver keeps Date's default of 1/1/0001, so the scan result always
        ' counts as new. This holds even when nothing matched and xu_date is still the 2004 floor.
        If Dir("d:\stk\" & Trim(program_name) & "-ver.txt") = "" Then
        Else

            ' Reads record 1 of a random-access file sized to the ver_no structure; its xver text
            ' must be a date CDate can parse.
            FileOpen(fileNumber, "d:\stk\" & Trim(program_name) & "-ver.txt", OpenMode.Random, , OpenShare.Default, Len(xxver))
            FileGet(fileNumber, xxver, 1)

            xver = CDate(xxver.xver)

            FileClose(fileNumber)

        End If

        'new prg 
        If xu_date > xver Then

            ' Callers tell the two results apart by the "XXX" prefix, which is also used on the
            ' error path.
            xmess = up_file


        Else

            xmess = "XXX" & up_file

        End If

        write_log("get_update " & " " & xmess)

        reader.Close()

        response.Close()

        Return xmess

log_error:
        write_log("get_update --- " & Err.Description)
        ' A failure before the scan finished returns whatever up_file held at that moment, with
        ' the prefix.
        Return "XXX" & up_file


    End Function


    ''' <summary>
    ''' Performs the same latest-entry scan as get_update, but with the Upd_User and Upd_Pass
    ''' credentials. It returns up_file when no file of that name exists in path, and "" when one
    ''' already does. On error, it logs and returns "XXX" &amp; up_file.
    ''' </summary>
    Function get_updateT(ByVal yt As String, path As String, prg As Integer) As String

        'Load begin file
        Dim old_nfile As String

        On Error GoTo log_error


        Dim ftpRequest As FtpWebRequest = FtpWebRequest.Create(Upd_Server)


        Dim reader As StreamReader

        ' Get the object used to communicate with the server.
        Dim myProxy As System.Net.WebProxy = _
          System.Net.WebProxy.GetDefaultProxy()
        ftpRequest.Proxy = myProxy


        ftpRequest.Credentials = New _
            Net.NetworkCredential(Upd_User, Upd_Pass)
        ftpRequest.Method = Net.WebRequestMethods.Ftp.ListDirectoryDetails


        Dim response As Net.FtpWebResponse = ftpRequest.GetResponse()
        Dim responseStream As Stream = response.GetResponseStream()

        reader = New StreamReader(responseStream)

        Dim readline As String
        Dim mydate As Date
        Dim mytime As Date
        Dim mydatetime As Date
        Dim year As Integer, month As Integer, day As Integer
        Dim Hours As Integer, Minutes As Integer
        Dim xyear As String, xmonth As String, xday As String
        Dim xHours As String, xMinutes As String
        Dim listing_line As String

        Dim prefix_length As Integer, match_position As Integer, seconds As Integer

        prefix_length = Len(yt)
        Dim d_time As Date = #1/1/2004#
        Do

            readline = reader.ReadLine

            If Len(readline) < 1 Then Exit Do

            Dim xd_line() As String = Split(readline, vbCrLf)


            For iyy = 0 To UBound(xd_line)

                If Len(xd_line(iyy)) > 0 Then

                    listing_line = xd_line(iyy)

                    If InStr(UCase(listing_line), UCase(yt)) > 0 Then

                        match_position = InStr(1, UCase(listing_line), UCase(yt))
                        old_nfile = Mid(listing_line, match_position, 28 + prefix_length)


                        xyear = Mid(Trim(old_nfile), prefix_length + 1, 4)
                        xmonth = Mid(Trim(old_nfile), prefix_length + 6, 2)
                        xday = Mid(Trim(old_nfile), prefix_length + 9, 2)
                        xHours = Mid(Trim(old_nfile), prefix_length + 12, 2)
                        xMinutes = Mid(Trim(old_nfile), prefix_length + 15, 2)

                        year = CInt(xyear)
                        month = CInt(xmonth)
                        day = CInt(xday)
                        Hours = CInt(xHours)
                        Minutes = CInt(xMinutes)


                        mydate = DateSerial(year, month, day)
                        mytime = TimeSerial(Hours, Minutes, seconds)
                        mydatetime = mydate & " " & mytime

                        If mydatetime > d_time Then

                            d_time = mydatetime

                            up_file = old_nfile

                        End If

                    End If

                End If


            Next

        Loop

        xu_date = d_time

        Dim strPath As String
        Dim fileNumber As Integer
        strPath = path

        If Right(strPath, 1) <> "\" Then strPath = Trim(strPath & "\")
        strPath = strPath


        fileNumber = FreeFile()


        ' Dir returns "" for a missing file, so an update already present in path yields an empty
        ' result.
        If Dir(strPath & up_file) = "" Then
            get_updateT = up_file
        Else
            get_updateT = ""
        End If

        reader.Close()
        response.Close()
        ' Exit Function keeps the normal path from running into log_error.
        Exit Function

log_error:
        ' Logs under the same prefix as get_update, so the log does not show which of the two
        ' failed.
        write_log("get_update --- " & Err.Description)
        get_updateT = "XXX" & up_file


    End Function

    ''' <summary>
    ''' Builds and uploads a problem report. Errors before On Error GoTo 0 go to errLabel, which
    ''' writes the error text to send_us.dat. Errors after it propagate to the caller. Choosing
    ''' xCont = 1 in the dialog terminates the application, and nothing is sent.
    ''' </summary>
    Sub send_errNN()

        Dim strPath As String
        Dim shortPath As String
        Dim datafile As Short
        Dim newdat As ztype

        Dim pappt As String
        Dim rename_result As String
        Dim instance_part As String
        Dim nfile As String
        Dim xs_file As String, server_name As String, just_ip As String
        Dim ff_file As String

        Dim result_txt As xresult_txt
        Dim cpuTemp As String
        Dim strHostName As String

        ' Clearing these first keeps values from an earlier report from leaking into this one if
        ' the dialog leaves them unset.
        xerr_add = ""
        xerr_desc = ""
        xAtt_pict = 0
        xAtt_data = 0
        xCont = 0

        Dim sbuffer As New Text.StringBuilder(256)
        Dim ds As New Diagnostics.Process

        On Error GoTo errLabel

        strPath = My.Application.Info.DirectoryPath & "\err_cap"

        If Directory.Exists(strPath) Then
        Else
            Directory.CreateDirectory(strPath)
        End If
        write_log(strPath)

        ff_file = strPath & "\" & "err_pict.png"
        If File.Exists(ff_file) Then
            File.Delete(ff_file)
        End If


        ' Kill raises an error when the wildcard matches no file; Resume Next lets an empty folder
        ' pass for both patterns.
        On Error Resume Next

        Kill(strPath & "\" & "*.dat")
        Kill(strPath & "\" & "*.rar")

        On Error GoTo errLabel

        ''''Capture screen

        ''----------------------------------------------Get screen 
        Dim bmp As Bitmap
        Dim g As Graphics
        ' My.Computer.Screen is the primary display, so only an area of its size, starting at
        ' (0,0), is captured.
        bmp = New Bitmap(My.Computer.Screen.Bounds.Width, My.Computer.Screen.Bounds.Height)

        'Create an invisible graphic that will hold the screen
        g = Graphics.FromImage(bmp)

        'Copy the screen onto the invisible graphic
        g.CopyFromScreen(New Point(0, 0), New Point(0, 0), New Size(My.Computer.Screen.Bounds.Width, My.Computer.Screen.Bounds.Height))
        g.Save()

        'Save to disk
        ' GDI+ opens the path itself, which MONO_IOMAP doesn't map: / for \ (Windows takes both).
        bmp.Save(Replace(ff_file, "\", "/"), ImageFormat.Png)
        g.Dispose() : bmp.Dispose()

        Dim ff As Integer
        ff = FreeFile()

        ' Reads record 1 as a Short, two bytes, giving the program number used to pick the
        ' settings file.
        FileOpen(ff, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(datafile))
        FileGet(ff, datafile, 1)
        FileClose(ff)

        'get last prg_no
        Dim prg_no As Short
        prg_no = datafile

        ff = FreeFile()

        ' The settings file index is one above the stored number; a stored 2 opens datacon3.stk.
        FileOpen(ff, My.Application.Info.DirectoryPath & "\datacon" & Trim(Str(prg_no + 1)) & ".stk", OpenMode.Random, , OpenShare.Default, Len(newdat))
        FileGet(ff, newdat, 1)
        FileClose(ff)

        'ftp
        xs_file = decod_txt(Trim(newdat.xdata))
        server_name = decod_txt(Trim(newdat.xserver))
        just_ip = decod_txt(Trim(newdat.xip))

        ' When the decoded server name has a backslash, the part from it onward is kept.
        ' "HOST\INST1" gives "\INST1", which is then appended to the decoded address.
        If InStr(1, Trim(server_name), "\") > 0 Then

            Dim backslash_position As Integer
            backslash_position = InStr(1, Trim(server_name), "\")
            instance_part = Mid(Trim(server_name), backslash_position, Len(Trim(server_name)) - backslash_position + 1)

        Else
            instance_part = ""
        End If

        server_name = Trim(just_ip) & instance_part

        strHostName = System.Net.Dns.GetHostName

        ' err_desc.xd_up is 1 only when this machine's host name equals the decoded address plus the
        ' part of the server field from its first backslash.
        If Trim(UCase(strHostName)) <> Trim(UCase(server_name)) Then
            err_desc.xd_up = 0
        Else
            err_desc.xd_up = 1
        End If

        err_desc.ShowDialog()

        ' End terminates the whole application at once; no archive is built or sent.
        If xCont = 1 Then
            End
        End If

        ' err.rar, made as send_err makes its report, less the database: the title and description
        ' written beside the picture, then each chosen part and the logs folder added with rar.exe.
        File.WriteAllText(strPath & "\err_title.txt", xerr_add & vbCrLf)
        If xerr_desc <> "" Then File.WriteAllText(strPath & "\err_desc.txt", xerr_desc & vbCrLf)
        For Each xs_file In {IIf(xAtt_pict <> 0, ff_file, ""), My.Application.Info.DirectoryPath & "\logs\", xExt_file, IIf(xatt_vidio = 1, My.Application.Info.DirectoryPath & "\AVI\tmk_avi.avi", ""), IIf(xerr_desc <> "", strPath & "\err_desc.txt", ""), strPath & "\err_title.txt"}
            ' Shell waits for each archiver run to finish, so every chosen part is in err.rar
            ' before the rename below; empty entries are skipped.
            If xs_file <> "" Then Shell(Environ("ProgramFiles") & "\winrar\rar.exe a -ep " & strPath & "\err.rar " & xs_file, vbHide, True)
        Next

        ff = FreeFile()

        FileOpen(ff, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(datafile))
        FileGet(ff, datafile, 1)
        FileClose(ff)

        Dim xprg_name As String, rarf As String


        xprg_name = get_prgname(prg_no + 1, 1)

        'إيجاد اسم الملف المناسب
        rarf = "xxx-Tmk-" & xprg_name & "-" & Trim(Str(fcust)) & "-" & Trim(Str(fprg)) & "-" & Format(Now.Date, "yy-MM-dd-") & TimeOfDay.ToString("h-mm tt") & "-" & Trim(cpuTemp) & "=" & xerr_add & "_" & xsugg & ".rar"

        ' Drops the first four characters, "xxx-", so the server-side name after the final rename
        ' begins with "Tmk-".
        nfile = Mid(rarf, 5)

        ff_file = strPath & "\" & rarf

        sbuffer = New Text.StringBuilder(256)

        ' Before calling GetShortPathName, initialize 
        ' the StringBuilder to a suitable length. 
        ' If this is not a large enough size, GetShortPathName 
        ' sets this to the required buffer size. 
        GetShortPathName(strPath, sbuffer, sbuffer.Capacity)

        ' The short form of the err_cap folder is used to locate err.rar for the rename.
        shortPath = sbuffer.ToString

        ''''''''
        shortPath = shortPath & "\err.rar"

        ' RenameFile takes only the new name and keeps the folder; it raises an error if err.rar
        ' was never created or rarf already exists there.
        My.Computer.FileSystem.RenameFile(shortPath, rarf)
        '''''''''''''
        Dim pos1 As Integer
        Dim archive_extension As String

        pappt = My.Application.Info.DirectoryPath

        Dim archive_name As String

        archive_name = Mid(ff_file, InStrRev(ff_file, "\") + 1)
        pos1 = InStr(archive_name, ".")

        archive_extension = Right(archive_name, Len(archive_name) - pos1 + 1)
        write_log("10")
        ' From here on, errors are no longer routed to errLabel but go to the caller.
        On Error GoTo 0

        Dim ftp_client As New tmkfun.Class1

        result_txt.xpath = "جاري رقع المشكله"

        ff = FreeFile()

        ' Record 1 of result.dat holds a status text while the upload runs; it is blanked again at
        ' the end.
        FileOpen(ff, pappt & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))

        FilePut(ff, result_txt, 1)
        FileClose(ff)

        Emp_tsk_Server = tmk_serverT & "/" & "EMP_tasks"
        Emp_tsk_User = tmk_userT
        Emp_tsk_Pass = tmk_pass

        PFtpLink = Emp_tsk_Server
        pUName = Emp_tsk_User
        pPWD = Emp_tsk_Pass
        pCompleteLocalPath = ff_file
        ' These globals are set immediately before the modal upload dialog, which is the only step
        ' between here and the server rename.
        pnew_name = rarf

        write_log("11")
        uploade_f.xstr_l = "جاري رفع المشكله"
        uploade_f.ShowDialog()

        ' The upload under rarf is renamed to nfile; the result is compared as the text "True".
        rename_result = RenameFileOnServer(Emp_tsk_Server, rarf, nfile, Emp_tsk_User, Emp_tsk_Pass)


        If rename_result = "True" Then

            MsgBox("تم  رفع المشكله")

        End If


        ' The text in send_us.dat depends only on xdown_d; the message box above depends only on
        ' the rename result.
        If xdown_d = True Then

            result_txt.xpath = "تم  رفع المشكله"

            ff = FreeFile()

            FileOpen(ff, pappt & "\send_us.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))

            FilePut(ff, result_txt, 1)
            FileClose(ff)
            write_log("تم  رفع المشكله")
        Else
            result_txt.xpath = "فشل رفع المشكله .. نرجو اعادة المحاولة"


            ff = FreeFile()

            FileOpen(ff, pappt & "\send_us.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))

            FilePut(ff, result_txt, 1)
            FileClose(ff)
            write_log("فشل رفع المشكله .. نرجو اعادة المحاولة")
        End If

        ' Blanking result.dat keeps the in-progress text from remaining after the report finishes.
        result_txt.xpath = "  "

        ff = FreeFile()

        FileOpen(ff, pappt & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))

        FilePut(ff, result_txt, 1)
        FileClose(ff)

        write_log("End send Us")
        Exit Sub
' The error text is logged and written to send_us.dat, in place of the report's outcome.
errLabel:
        result_txt.xpath = Err.Description
        write_log("send err --- " & result_txt.xpath)
        ff = FreeFile()
        FileOpen(ff, My.Application.Info.DirectoryPath & "\send_us.dat", OpenMode.Random, , OpenShare.Shared, Len(result_txt))
        FilePut(ff, result_txt, 1)
        FileClose(ff)

    End Sub


End Module
