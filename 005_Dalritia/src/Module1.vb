Partial Module Module1
    ''' <summary>
    ''' Reset to zero at the start of new_update; at the check that follows, a nonzero value makes
    ''' the routine write a cancel status to active.dat and return before any network work.
    ''' </summary>
    Public xdo_upt_scr As Integer
    ''' <summary>
    ''' When equal to "test", new_update copies the Upd_T_* settings over the Upd_* connection
    ''' settings before the first download lookup; new_update itself assigns a different value just
    ''' before that check.
    ''' </summary>
    Public zupd_typ As String
    ''' <summary>
    ''' When "0", new_update calls data_back after the update data has been sent and before any
    ''' process is stopped or any file is read.
    ''' </summary>
    Public xdata_b As String
    ''' <summary>
    ''' Set after a successful download; True extracts and starts the update in place, False copies
    ''' the extracted program to a folder the user picks.
    ''' </summary>
    Public xrun As Boolean
    ''' <summary>
    ''' Appended to tmk_server to form the location that find_sec is given during the year-end
    ''' check.
    ''' </summary>
    Public actV_folder As String

    ''' <summary>
    ''' Status text reaches callers through two files in the program folder: result.dat carries
    ''' progress and active.dat the final outcome. Each is written as record 1 of a random-access
    ''' file, so a reader sees only the latest message. Order matters: close the running programs
    ''' first, then read the index and target folder, name the update, check disk space, download,
    ''' then install or copy, and finish with do_activat2(1).
    ''' </summary>
    Public Sub new_update()
        On Error GoTo log_error
        write_log("Start Update")
        Dim ftp_client As New tmkfun.Class1
        ' xpath is the program folder with exactly one trailing backslash; every status file is
        ' placed there.
        Dim xpath As String = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath))
        ' Removing a stale active.dat is best-effort, so a missing file must not stop the run;
        ' errors are ignored only for the Kill.
        On Error Resume Next
        Kill(xpath & "active.dat")
        ' With handling disabled, an error from here until save_error is armed (connectivity
        ' check, sending data) propagates to the caller instead of being logged.
        On Error GoTo 0
        xdo_upt_scr = 0
        zupd_typ = "Noraml"
        xdo_upt_scr = 0
        If xdo_upt_scr <> 0 Then
            write_log("Do update cancel")
            Dim itemp1 As Integer
            Dim updT1 As xresult_txt
            updT1.xpath = "فشل انزال ملف التفعيل"

            itemp1 = FreeFile()
            ' Opening Random with record length Len(updT1) and putting at record 1 overwrites any
            ' earlier message in the same file.
            FileOpen(itemp1, xpath & "\active.dat", OpenMode.Random,
                     OpenAccess.Default, OpenShare.Shared, Len(updT1))
            FilePut(itemp1, updT1, 1)
            FileClose(itemp1)
            Exit Sub
        End If

        ' The swap happens before every download call, so test mode changes the primary server,
        ' user, password and port together.
        If zupd_typ = "test" Then
            Upd_User = Upd_T_User
            Upd_Server = Upd_T_Server
            Upd_Pass = Upd_T_Pass
            Upd_Port = Upd_T_Port
        End If
        ' Without a connection the routine records the reason and returns before any process is
        ' terminated.
        If internetstatus() = False Then
            Dim itemp1 As Integer
            Dim updT1 As xresult_txt
            itemp1 = FreeFile()
            updT1.xpath = "لا يوجد اتصال بالانترنت "
            FileOpen(itemp1, xpath & "\active.dat", OpenMode.Random,
                     OpenAccess.Default, OpenShare.Shared, Len(updT1))
            FilePut(itemp1, updT1, 1)
            FileClose(itemp1)
            write_log("لا يوجد اتصال بالانترنت ")
            write_log("update end")
            Exit Sub
        End If

        write_log("send upd data")
        send_upd_data("Update")
        write_log("send upd data .... done ")
        write_log("send upd data")

        ' From here on, an error jumps to save_error, which stores Err.Description in active.dat
        ' and then falls into log_error.
        On Error GoTo save_error
        If xdata_b = "0" Then
            data_back()
        End If
        write_log("send upd data end")

        Dim pr2 As Process

        Dim xml_file As String
        xml_file = "Solrilio_sec.rar"
        ' Matching is on ProcessName, which excludes the .exe extension. Processes with either
        ' listed name are terminated so their files can be replaced.
        For Each pr2 In System.Diagnostics.Process.GetProcesses

            If pr2.ProcessName = "autoactiv" Then pr2.Kill() Else If pr2.ProcessName = "Solrilio" Then pr2.Kill()

        Next
        Dim itemp As Integer
        Dim ucon As ztype
        Dim xid As Short
        itemp = FreeFile()
        ' bian3.FIL holds a single Short at record 1. It is a zero-based index that is always used
        ' plus one: with xid = 2 the routine reads datacon3.stk, asks get_prgname(3, 1) and later
        ' writes Update3.TAM.
        FileOpen(itemp, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random,
                 OpenAccess.Default, OpenShare.Shared, Len(xid))
        FileGet(itemp, xid, 1)
        FileClose(itemp)
        Dim t_xdis As Short
        t_xdis = xid

        itemp = FreeFile()
        FileOpen(itemp, My.Application.Info.DirectoryPath & "\datacon" & Trim(Str(t_xdis + 1)) & ".stk", OpenMode.Random,
                 OpenAccess.Default, OpenShare.Default, Len(ucon))
        FileGet(itemp, ucon, 1)

        FileClose(itemp)
        Dim xserv As String
        Dim xdrv As String
        Dim xpath_s As String
        Dim instance_part As String
        Dim xip As String
        xdrv = ucon.xdata
        xserv = ucon.xserver
        ' The raw assignments above are overwritten; only the trimmed, decod_txt-decoded values
        ' are used.
        xdrv = decod_txt(Trim(ucon.xdata))
        xserv = decod_txt(Trim(ucon.xserver))

        xip = decod_txt(Trim(ucon.xip))

        ' The instance part keeps the backslash. For xserv = "HOST\INST" the backslash is at 5,
        ' Mid takes 9-5+1 = 5 characters and gives "\INST", which is then appended to the decoded
        ' IP.
        If InStr(1, Trim(xserv), "\") > 0 Then
            Dim backslash_position As Integer
            backslash_position = InStr(1, Trim(xserv), "\")
            instance_part = Mid(Trim(xserv), backslash_position, Len(Trim(xserv)) - backslash_position + 1)
        Else

            instance_part = ""
        End If
        xdrv = Trim(xip)
        xserv = xdrv & instance_part
        itemp = FreeFile()
        Dim xdist_T As xdist_s
        ' bian5.FIL record 1 supplies the base folder; the Update subfolder under it becomes the
        ' download target.
        FileOpen(itemp, My.Application.Info.DirectoryPath & "\bian5.FIL", OpenMode.Random,
                 OpenAccess.Default, OpenShare.Default, Len(xdist_T))
        FileGet(itemp, xdist_T, 1)
        FileClose(itemp)
        write_log("update 14")
        xpath_s = Trim(xdist_T.xpath)
        If Microsoft.VisualBasic.Right(xpath_s, 1) <> "\" Then
            xpath_s = Trim(xpath_s & "\")
        End If
        xpath_s = xpath_s & "Update"
        write_log(xpath_s)

        Dim zfil As String
        zfil = Dir(xpath_s, FileAttribute.Directory)
        write_log(xpath_s)
        ' Dir with the Directory attribute returns "" when the folder is absent. MkDir creates
        ' only that last level, so the base folder must already exist.
        If Trim(zfil) = "" Then
            MkDir(xpath_s)
        End If
        write_log(xpath_s)
        If Microsoft.VisualBasic.Right(xpath_s, 1) <> "\" Then
            xpath_s = Trim(xpath_s & "\")
        End If
        Dim xfil_u As String
        ' xfil_u is the name prefix of this program's update archives. Its length, x_indx, is used
        ' later to slice the date and time out of the archive name.
        xfil_u = get_prgname(xid + 1, 1)
        write_log("update 15")
        Dim x_indx As Integer
        x_indx = Len(xfil_u)
        write_log("update 16")
        Dim xupdfil As String
        ' get_update has three outcomes besides a plain name: "" means no updates, exactly "XXX"
        ' means nothing was found, and "XXX" followed by a name means no newer version exists.
        xupdfil = get_update(xfil_u, xpath_s, xid + 1, Upd_User, Upd_Pass)
        ' Any of those outcomes from the primary server triggers one retry against the fallback
        ' server. Upd_Server, Upd_User, Upd_Pass and Upd_Port stay switched afterwards, so the
        ' size query below uses the same server.
        If xupdfil = "" Or Left(xupdfil, 3) = "XXX" Then
            write_log("update ****************  tmk server")
            Upd_User = tmk_user
            Upd_Server = tmk_server & "/" & Upd_folder
            Upd_Pass = tmk_pass
            Upd_Port = ""
            xupdfil = get_update(xfil_u, xpath_s, xid + 1, Upd_User, Upd_Pass)
            write_log("update ****************  tmk server *** " & xupdfil)

        End If
        If xupdfil = "" Or Left(xupdfil, 3) = "XXX" Then
            If xupdfil = "XXX" Then
                Dim itemp1 As Integer
                Dim updT1 As xresult_txt
                itemp1 = FreeFile()
                updT1.xpath = "لم يتم العثور علي ملف التحديث"
                FileOpen(itemp1, xpath & "\active.dat", OpenMode.Random,
                         OpenAccess.Default, OpenShare.Shared, Len(updT1))
                FilePut(itemp1, updT1, 1)
                FileClose(itemp1)

                write_log("لم يتم العثور علي ملف التحديث")
                Dim itemp3 As Integer
                updT1.xpath = "لم يتم العثور علي ملف التحديث"
                itemp3 = FreeFile()
                FileOpen(itemp3, xpath & "\result.dat", OpenMode.Random,
                         OpenAccess.Default, OpenShare.Shared, Len(updT1))
                FilePut(itemp3, updT1, 1)
                FileClose(itemp3)
                Exit Sub
            End If
            If xupdfil = "" Then
                Dim itemp1 As Integer
                Dim updT1 As xresult_txt
                itemp1 = FreeFile()
                updT1.xpath = "لا يوجد ملفات تحديث لهذا البرنامج"
                FileOpen(itemp1, xpath & "\active.dat", OpenMode.Random,
                         OpenAccess.Default, OpenShare.Shared, Len(updT1))
                FilePut(itemp1, updT1, 1)
                FileClose(itemp1)
                Dim itemp3 As Integer
                write_log("لا يوجد ملفات تحديث لهذا البرنامج")
                updT1.xpath = "لا يوجد ملفات تحديث لهذا البرنامج"
                itemp3 = FreeFile()
                FileOpen(itemp3, xpath & "\result.dat", OpenMode.Random,
                         OpenAccess.Default, OpenShare.Shared, Len(updT1))
                FilePut(itemp3, updT1, 1)
                FileClose(itemp3)
                Exit Sub

            End If
            Dim iresponse As Short
            iresponse = MsgBox("لا يوجد اصدارات احدث ، هل تريد اعادة التنزيل؟", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Solrilio Utility")
            If iresponse = vbYes Then
                ' Stripping the three-character prefix: "XXXname.rar" has length 11, and Mid from
                ' 4 for 8 characters gives "name.rar".
                xupdfil = Mid(xupdfil, 4, Len(xupdfil) - 3)
            Else
                Dim itemp1 As Integer
                Dim updT1 As xresult_txt
                itemp1 = FreeFile()
                updT1.xpath = "تم الغاء التحديث"
                FileOpen(itemp1, xpath & "\active.dat", OpenMode.Random,
                         OpenAccess.Default, OpenShare.Shared, Len(updT1))
                FilePut(itemp1, updT1, 1)
                FileClose(itemp1)
                write_log("تم الغاء التحديث")
                Exit Sub
            End If
        End If
        Dim xres As Boolean
        Dim NumDays As Date
        Dim xser As String
        ' The year comparison is true only when today is within the last 15 days of a year; only
        ' then must find_sec succeed for the update to continue.
        NumDays = DateAdd("d", 15, Today.Date)
        xres = True
        If Year(NumDays) > Year(Now.Date) Then
            xres = find_sec(xser, xpath, t_xdis + 1, tmk_user, tmk_pass, tmk_server & "/" & actV_folder)
            If xres = False Then
                Dim itemp1 As Integer
                Dim updT1 As xresult_txt
                itemp1 = FreeFile()
                updT1.xpath = "لا يمكن التحديث في الوقت الحالي"
                FileOpen(itemp1, xpath & "\active.dat", OpenMode.Random,
                         OpenAccess.Default, OpenShare.Shared, Len(updT1))
                FilePut(itemp1, updT1, 1)
                FileClose(itemp1)
                write_log("لا يمكن التحديث في الوقت الحالي")

                Exit Sub
            End If
        End If

        Dim resutl_store As Integer
        resutl_store = 0
        Dim itemp2 As Integer
        Dim updT2 As xresult_txt
        updT2.xpath = "جاري تنزيل ملف التحديث"
        itemp2 = FreeFile()
        ' This progress message is replaced in result.dat by the download outcome further down.
        FileOpen(itemp2, xpath & "\result.dat", OpenMode.Random,
                 OpenAccess.Default, OpenShare.Shared, Len(updT2))
        FilePut(itemp2, updT2, 1)
        FileClose(itemp2)

        Dim xt As Long
        ' xt is compared against the free space of the drive root taken from the first three
        ' characters of the path, e.g. "D:\" for "D:\base\Update\".
        xt = get_ftp_file_size(Upd_Server, xupdfil, Upd_User, Upd_Pass)

        Dim ix_drv As Single
        ix_drv = get_free_space(Microsoft.VisualBasic.Left(xpath_s, 3))
        ' When space is short, the dialog at label 100 repeats until the chosen drive is not a
        ' CD-ROM and has room. Cancelling returns an empty path, which ends the update without
        ' writing any status.
        If ix_drv < xt Then
            write_log("مساحه الهارد لا تكفي")
100:        Dim FBD As New System.Windows.Forms.FolderBrowserDialog()
            FBD.ShowDialog()
            Dim selectedFolder As String = FBD.SelectedPath

            If selectedFolder <> "" Then
                Dim s_drv As String = Microsoft.VisualBasic.Left(selectedFolder, 1)
                Dim drv_typ As Integer
                drv_typ = drvtyp(s_drv)
                If drv_typ = IO.DriveType.CDRom Then
                    MsgBox("لا يمكن النسخ علي هذا القرص", MsgBoxStyle.OkOnly, "Solrilio Utility")
                    GoTo 100
                End If
                ix_drv = get_free_space(Microsoft.VisualBasic.Left(selectedFolder, 3))
                If ix_drv < xt Then
                    MsgBox("مساحه الهارد لا تكفي برجاء اختيار مكان اخر")
                    GoTo 100
                Else
                    xpath_s = IIf(Microsoft.VisualBasic.Right(selectedFolder, 1) <> "\", selectedFolder & "\", selectedFolder)
                End If

            Else
                Exit Sub
            End If
        End If

        write_log("new Update -- " & xpath_s)
        Dim attr As String
        Dim xres1 As Boolean

        ' The port is taken from the test settings for the download step regardless of zupd_typ.
        Upd_Port = Upd_T_Port
        ' An archive already present in the target folder is not downloaded again and counts as a
        ' successful download.
        attr = Dir(xpath_s & xupdfil, FileAttribute.Normal)
        If attr = "" Then
            ' If the primary download fails, get_updateL looks the name up on the alternate source
            ' using the same "" and "XXX" conventions, and down_updl fetches from
            ' My.Settings.Upd_L_Server.
            xres1 = ftp_client.down_upd(xupdfil, xpath_s)
            If xres1 = False Then
                Dim xupd1 As String
                xupd1 = ftp_client.get_updateL(xfil_u, xpath_s, xid + 1)
                If xupd1 = "" Or Left(xupd1, 3) = "XXX" Then
                    Dim iresponse As Short
                    iresponse = MsgBox("لا يوجد اصدارات احدث ، هل تريد اعادة التنزيل؟", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Solrilio Utility")
                    If iresponse = vbYes Then
                        ' If the alternate lookup returned "" and the user answers Yes, xupdfil
                        ' keeps the name found earlier.
                        If xupd1 <> "" Then xupdfil = Mid(xupd1, 4, Len(xupd1) - 3)

                    Else
                        itemp2 = FreeFile()
                        updT2.xpath = "تم الغاء التحديث"

                        FileOpen(itemp2, xpath & "\active.dat", OpenMode.Random,
                                 OpenAccess.Default, OpenShare.Shared, Len(updT2))
                        FilePut(itemp2, updT2, 1)
                        FileClose(itemp2)
                        write_log("تم الغاء التحديث")
                        Exit Sub

                    End If
                Else
                    xupdfil = xupd1
                End If
                write_log(xpath_s)
                write_log(xupdfil)
                xres1 = ftp_client.down_updl(xupdfil, xpath_s, My.Settings.Upd_L_Server, "UPDATE_FTP_USER", "UPDATE_FTP_PASSWORD")

            End If
        Else
            xres1 = True
        End If
        If xres1 = True Then
            itemp2 = FreeFile()
            updT2.xpath = "تم تنزيل ملف التحديث"

            FileOpen(itemp2, xpath & "\result.dat", OpenMode.Random,
                     OpenAccess.Default, OpenShare.Shared, Len(updT2))
            FilePut(itemp2, updT2, 1)
            FileClose(itemp2)
            write_log("تم تنزيل ملف التحديث")
            xrun = True
            If xrun = True Then
                ' Shell returns without waiting for the command to finish. The fixed 10-second
                ' sleeps give the service stop and uninstall time to complete before the
                ' executable is deleted.
                Shell("net stop first_service", AppWinStyle.NormalFocus)
                System.Threading.Thread.Sleep(10000)
                Dim path_of_s As String
                path_of_s = "D:\stk\first_service.exe"

                Shell("C:\Windows\Microsoft.NET\Framework\v4.0.30319\installutil.exe  /u  " & path_of_s, AppWinStyle.NormalFocus)
                System.Threading.Thread.Sleep(10000)
                On Error Resume Next
                Kill("D:\stk\first_service.exe")
                On Error GoTo save_error

                Dim upd_year, upd_month, upd_day, upd_hour, upd_min, upd_sec As Integer
                Dim upd_date As Date
                Dim upd_time As DateTime
                ' The archive name must be the prefix followed by fixed positions for year, month,
                ' day, hour and minute, each preceded by one separator. With x_indx = 3, the year
                ' is characters 4-7, month 9-10, day 12-13, hour 15-16 and minute 18-19.
                upd_year = Mid(Trim(xupdfil), x_indx + 1, 4)
                upd_month = Mid(Trim(xupdfil), x_indx + 6, 2)
                upd_day = Mid(Trim(xupdfil), x_indx + 9, 2)
                upd_hour = Mid(Trim(xupdfil), x_indx + 12, 2)
                upd_min = Mid(Trim(xupdfil), x_indx + 15, 2)
                upd_date = DateSerial(upd_year, upd_month, upd_day)
                upd_time = TimeSerial(upd_hour, upd_min, upd_sec)
                ' xu_date receives the date and time as text and is what gets stored in the .TAM
                ' record below.
                xu_date = upd_date & " " & upd_time
                If Microsoft.VisualBasic.Right(xpath_s, 1) <> "\" Then
                    xpath_s = Trim(xpath_s & "\")
                End If

                zfil = Dir(xpath_s, FileAttribute.Directory)
                If Trim(zfil) = "" Then
                    MkDir(xpath_s)
                End If
                If Microsoft.VisualBasic.Right(xpath_s, 1) <> "\" Then
                    xpath_s = Trim(xpath_s & "\")
                End If
                Dim pr3 As Process
                ' Any running WinRAR process is terminated before UnRar so it does not hold the
                ' archive or the target folder.
                For Each pr3 In System.Diagnostics.Process.GetProcesses

                    If pr3.ProcessName = "WinRAR" Then pr3.Kill()

                Next
                ' The archive is extracted into the folder it was downloaded to, and the extracted
                ' program is started minimized after a fixed wait.
                UnRar(xpath_s, xpath_s & Trim(xupdfil))
                System.Threading.Thread.Sleep(10000)
                Shell(xpath_s & "solrilio.exe", AppWinStyle.MinimizedFocus)

                Dim ufil As my_date
                Dim uind As Integer
                uind = FreeFile()
                ufil.xd = xu_date
                write_log(xpath_s & "Update" & Trim(Str(xid + 1)) & ".TAM")
                ' Update{n}.TAM, with n = xid + 1, stores the update date at record 1 in the
                ' download folder.
                FileOpen(uind, xpath_s & "Update" & Trim(Str(xid + 1)) & ".TAM",
                         OpenMode.Random, OpenAccess.Default,
                         OpenShare.Default, Len(ufil))
                ufil.xd = xu_date
                FilePut(uind, ufil, 1)
                FileClose(uind)
            Else

101:            Dim FBD As New System.Windows.Forms.FolderBrowserDialog()
                FBD.ShowDialog()
                Dim selectedFolder As String = FBD.SelectedPath
                If selectedFolder <> "" Then
                    Dim s_drv As String = Microsoft.VisualBasic.Left(selectedFolder, 1)
                    Dim drv_typ As Integer
                    drv_typ = drvtyp(s_drv)
                    If drv_typ = IO.DriveType.CDRom Then
                        MsgBox("لا يمكن النسخ علي هذا القرص", MsgBoxStyle.OkOnly, "Solrilio Utility")
                        GoTo 101
                    End If
                Else
                    GoTo 102
                End If
                itemp = FreeFile()
                FileOpen(itemp, My.Application.Info.DirectoryPath & "\bian5.FIL", OpenMode.Random,
                         OpenAccess.Default, OpenShare.Default, Len(xdist_T))
                FileGet(itemp, xdist_T, 1)
                FileClose(itemp)
                ' The extraction folder is rebuilt from bian5.FIL, so it ignores any folder chosen
                ' in the disk-space dialog earlier.
                xpath_s = Trim(xdist_T.xpath)
                If Microsoft.VisualBasic.Right(xpath_s, 1) <> "\" Then
                    xpath_s = Trim(xpath_s & "\")
                End If

                xpath_s = xpath_s & "Update\"

                Dim pr3 As Process
                For Each pr3 In System.Diagnostics.Process.GetProcesses

                    If pr3.ProcessName = "WinRAR" Then pr3.Kill()

                Next
                On Error Resume Next
                Kill(xpath_s & "\solrilio.exe")
                On Error GoTo 0

                UnRar(xpath_s, xpath_s & Trim(xupdfil))
                System.Threading.Thread.Sleep(10000)

                Dim xupdfil1 As String
                ' The copy is named after the archive with ".rar" replaced by ".exe". Replace is
                ' case-sensitive, so an archive ending in ".RAR" keeps its name.
                xupdfil1 = xupdfil.Replace(".rar", ".exe")
                ' Resume Next stays in effect for the rest of the routine, so a failing delete or
                ' copy does not change the status that is written.
                On Error Resume Next
                Kill(selectedFolder & "\" & xupdfil1)

                FileCopy(xpath_s & "solrilio.exe", selectedFolder & "\" & xupdfil1)
102:
            End If
        Else
            ' A failed download is recorded in active.dat and ends the routine before do_activat2
            ' runs.
            itemp2 = FreeFile()
            updT2.xpath = "فشل تنزيل ملف التحديث"
            FileOpen(itemp2, xpath & "\active.dat", OpenMode.Random,
                     OpenAccess.Default, OpenShare.Shared, Len(updT2))
            FilePut(itemp2, updT2, 1)
            FileClose(itemp2)
            write_log("فشل تنزيل ملف التحديث")
            Exit Sub
        End If

        ' do_activat2 runs after both the in-place install and the copy-to-folder path.
        do_activat2(1)

        itemp2 = FreeFile()
        updT2.xpath = "تمت عملية التحديث"

        ' The success message overwrites record 1 of active.dat, replacing any earlier outcome
        ' text.
        FileOpen(itemp2, xpath & "active.dat", OpenMode.Random,
                 OpenAccess.Default, OpenShare.Shared, Len(updT2))
        FilePut(itemp2, updT2, 1)
        FileClose(itemp2)
        write_log("تمت عملية التحديث")
        write_log("End Update")

        Exit Sub

' save_error records the error text in active.dat and then falls through to log_error, so the
' error is also logged.
save_error:
        updT2.xpath = Err.Description

        itemp2 = FreeFile()
        FileOpen(itemp2, xpath & "\active.dat", OpenMode.Random,
                 OpenAccess.Default, OpenShare.Shared, Len(updT2))
        FilePut(itemp2, updT2, 1)
        FileClose(itemp2)
log_error:
        write_log(Err.Description)
    End Sub

    ''' <summary>
    ''' Cleared when switching to the fallback server and set from Upd_T_Port before the download.
    ''' </summary>
    Public Upd_Port As String
    ''' <summary>
    ''' Appended to tmk_server to form the fallback update location.
    ''' </summary>
    Public Upd_folder As String
    ''' <summary>
    ''' Upd_T_User, Upd_T_Pass, Upd_T_Port and Upd_T_Server replace the primary connection settings
    ''' when zupd_typ is "test".
    ''' </summary>
    Public Upd_T_User As String
    Public Upd_T_Pass As String
    Public Upd_T_Port As String
    Public Upd_T_Server As String

    ''' <summary>
    ''' tmk_user and tmk_server are used for the fallback update lookup and for the year-end
    ''' find_sec check.
    ''' </summary>
    Public tmk_user As String
    Public tmk_server As String

End Module
