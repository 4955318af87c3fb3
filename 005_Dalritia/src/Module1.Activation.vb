Imports ADODB
Imports System.IO
Imports System.Security.Cryptography
Partial Module Module1
    ''' <summary>
    ''' Reset to 0 on every activation run; the module shares it as public state.
    ''' </summary>
    Public xdo_activ_src As Integer
    ''' <summary>
    ''' Activation type handed to chk_sec and get_sec; cleared to an empty string before either
    ''' call.
    ''' </summary>
    Public zactiv_typ As String
    ''' <summary>
    ''' Entries serve as path prefixes for the *.CDT search after GetMACAll runs; the loop stops at
    ''' the first prefix that matches a file.
    ''' </summary>
    Dim mac_arr() As String
    ''' <summary>
    ''' Runs one activation pass and reports progress by overwriting record 1 of result.dat and the
    ''' outcome in act_.dat. tty 0 is the interactive mode: it shows the agreement dialog and starts
    ''' the helper with argument 0. Any other tty skips the dialog, counts as agreed and passes 1.
    ''' </summary>
    Sub do_activat2(ByVal tty As Integer)
        Dim f_pass, f_user, f_laytoday, fname, cmd As String
        Dim f_enddate, f_type, active_end As DateTime
        Dim act_start, act_Enable As String
        Dim act_start_d, act_Enable_d As DateTime
        Dim f_period, f_class, f_renew As Integer
        Dim f_card As Integer
        Dim f_revive_act As Integer
        Dim xdist As xdist_s
        Dim sdr_act As SqlClient.SqlDataReader
        Dim sdr_fac As SqlClient.SqlDataReader
        Dim xo_resultX As String
        Dim XJ, i, xo_periodT As Integer
        Dim f_rule_clA, chn As String
        Dim XenS_mode As Short
        Dim xs As String
        Dim opr As OuterProcRelease

        Dim xact_status As Integer
        Dim xerror As String
        Dim xso As ADODB.Stream
        Dim xchk_sec1, upd_Flage, sw_exit As Boolean
        Dim f_ctr, f_file, f_file_arch As String
        Dim xfile As String
        Dim cfile As String
        Dim prcode As String
        write_log("main -- ")
        Dim xdata As C_data
        Dim zdata As C_data
        Dim mypath As String
        Dim fnum As Integer
        Dim result As xresult_txt
        Dim r As MsgBoxResult
        Dim p As Process
        Dim xdist0 As xdist_s
        Dim xfmt1 As xdist_s
        Dim xfmt2 As xdist_S_2008
        On Error GoTo 0
        ' Guarantees a trailing backslash, so "C:\App" becomes "C:\App\" while "C:\App\" stays as
        ' it is.
        mypath = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath))
        If tty = 0 Then xdo_upt_scr = 0
        ' Deletes act_.dat left by an earlier run so readers only see this run's outcome; Resume
        ' Next stops a missing file from raising an error.
        On Error Resume Next
        Kill(mypath & "act_.dat")
        On Error GoTo 0
        ' Cleared first so that, when tty is 0, only what is set while the dialog is open can let
        ' activation go on.
        xAGree = False
        write_log("activat  ===  555 ")
        If tty = 0 Then
            My.Forms.pdf_view.ShowDialog()
        Else
            xAGree = True
        End If
        write_log("activat  ===  666 ")
        ' On cancel, the status goes to act_.dat and End terminates the whole application, not
        ' just this Sub.
        If xAGree = False Then
            write_log("Do Activat cancel")
            result.xpath = "تم إلغاء التفعيل"
            fnum = FreeFile()
            ' Random mode with record length Len(result) means FilePut to record 1 always
            ' overwrites the single status record.
            FileOpen(fnum, mypath & "\act_.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
            FilePut(fnum, result, 1)
            FileClose(fnum)
            End
        End If

        Dim fnd_cdt As Boolean = False
        Dim ss1, ss2 As String
        ss2 = GetMACAll()
        ss1 = ""
        ' Probes each prefix with Dir and keeps the first matching *.CDT name in ss1. An empty Dir
        ' result means no match for that prefix.
        For i = 1 To mac_arr.Length - 1
            xfile = mac_arr(i - 1)
            ss1 = Dir(xfile & "*.CDT", FileAttribute.Normal)
            If ss1 = "" Then
                write_log(encod_txt("activat  ===  found "))
                write_log(encod_txt("activat  ===  found " & ss1))
                fnd_cdt = False
            Else
                fnd_cdt = True
                Exit For
            End If
        Next
        ' From here, errors while reading the found CDT file are ignored instead of aborting
        ' activation.
        On Error Resume Next
        If fnd_cdt = False Then
            write_log("activat  ===  found2 -- false ")
            xchk_sec1 = False
        Else
            write_log("activat  ===  found2 -- true ")
            Dim xdata2 As C_data
            write_log("activat  ===  found2 -- true " & mypath & ss1)
            fnum = FreeFile()
            ' Reads the first C_data record. A blank cname or coname sets xchk_sec1 to False.
            FileOpen(fnum, mypath & ss1, OpenMode.Random, , OpenShare.Shared, Len(xdata2))
            FileGet(fnum, xdata2, 1)
            FileClose(fnum)
            If Trim(xdata2.cname) = "" Or Trim(xdata2.coname) = "" Then
                xchk_sec1 = False
                GoTo _do
            End If

        End If
_do:
        xdo_activ_src = 0
        zactiv_typ = ""
        If tty = 0 Then
            zactiv_typ = ""
        End If
        Dim ccdist As New tmkfun.Class1
        On Error GoTo 0
        result.xpath = "تنشيط البرنامج"

        fnum = FreeFile()
        ' Writes the starting status to result.dat, which every later step overwrites in record 1.
        FileOpen(fnum, mypath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
        FilePut(fnum, result, 1)
        FileClose(fnum)

        write_log("activat  ===  1 ")
        ' Until the handler changes, any error jumps to L1, which only logs Err.Description.
        On Error GoTo L1
        ' Ends running autoactiv processes, so the executable can be deleted and replaced further
        ' down.
        For Each p In System.Diagnostics.Process.GetProcesses()
            If p.ProcessName = "autoactiv" Then
                p.Kill()
            End If
        Next p
        Dim xsec_file As String
        xsec_file = "Solrilio_sec.rar"
        fnum = FreeFile()
        ' bian3.FIL holds one Short. chk_sec and get_sec receive it plus one, so a stored 2 is
        ' passed as 3.
        FileOpen(fnum, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(XenS_mode))
        FileGet(fnum, XenS_mode, 1)
        FileClose(fnum)
        Dim XenS_mode2 As Short
        XenS_mode2 = XenS_mode
        write_log("activat  ===  2 ")
        fnum = FreeFile()
        ' The xpath of the first bian5.FIL record is the base folder. Its Update subfolder is
        ' created if missing: "D:\Data" becomes "D:\Data\Update\".
        FileOpen(fnum, My.Application.Info.DirectoryPath & "\bian5.FIL", OpenMode.Random, , , Len(xdist))
        FileGet(fnum, xdist, 1)
        FileClose(fnum)
        write_log("activat  ===  3 ")
        Dim actV_path, db_path As String
        actV_path = Trim(xdist.xpath)
        write_log("activat  ===  3x " & actV_path)
        If Microsoft.VisualBasic.Right(actV_path, 1) <> "\" Then
            actV_path = Trim(actV_path & "\")
        End If
        actV_path = actV_path & "Update"
        write_log("activat  ===  3y " & actV_path)
        write_log("activat  ===  3 " & actV_path)
        Dim myfile As String
        ' Dir with the Directory attribute returns an empty string when the folder is absent,
        ' which triggers MkDir.
        myfile = Dir(actV_path, FileAttribute.Directory)
        write_log("activat  ===  3 " & actV_path)
        If Trim(myfile) = "" Then MkDir(actV_path)
        If Microsoft.VisualBasic.Right(actV_path, 1) <> "\" Then
            actV_path = Trim(actV_path & "\")
        End If
        write_log("activat  ===  4 " & actV_path)
        write_log("activat  ===  4 ")
        write_log("activat  ===  4x " & actV_Server)
        write_log("activat  ===  4 ")
        Dim xxserver As String
        ' First try uses the primary credentials, with the server built as tmk_server & "/" &
        ' actV_folder.
        actV_User = tmk_user
        actV_Pass = tmk_pass
        actV_Port = ""
        actV_Server = tmk_server & "/" & actV_folder
        xchk_sec1 = chk_sec(fname, mypath, XenS_mode2 + 1, actV_User, actV_Pass, zactiv_typ, actV_Server, "")
        write_log("activat  ===  bb org " & CStr(xchk_sec1))
        ' Only if the primary check returns False are the T-suffixed user and server tried. Their
        ' values stay in the actV_* fields for get_sec and down_sec.
        If xchk_sec1 = False Then
            actV_User = tmk_userT
            actV_Pass = tmk_pass
            actV_Port = ""
            actV_Server = tmk_serverT & "/" & actV_folder
            write_log("activat  ===  we ")
            write_log("activat  ===  wexx " & actV_Server)
            xchk_sec1 = chk_sec(fname, mypath, XenS_mode2 + 1, actV_User, actV_Pass, zactiv_typ, actV_Server, "")
            write_log("activat  ===  bb tmp " & CStr(xchk_sec1))
        Else
        End If

        On Error GoTo L1
        write_log("activat  ===  4 s")
        ' Old CDT and .sec files are removed before get_sec fetches new ones; Resume Next
        ' tolerates cases where nothing matches.
        On Error Resume Next
        delete_all_file(mypath, "CDT", up_file_cdt)
        write_log("activat  ===  4 z")
        Kill(mypath & "*.sec")
        write_log("activat  ===  4w ")
        write_log("activat  ===   " & zactiv_typ)
        write_log("activat  ===   " & actV_Server)
        ' get_sec decides the branch: False writes the not-found status to both result.dat and
        ' act_.dat and leaves the Sub.
        xchk_sec1 = get_sec(fname, mypath, XenS_mode2 + 1, actV_User, actV_Pass, zactiv_typ, actV_Server)
        write_log("activat  ===   " & CStr(xchk_sec1))
        If xchk_sec1 = True Then

            result.xpath = "تم العثور علي ملف التنشيط"

            fnum = FreeFile()
            FileOpen(fnum, mypath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
            FilePut(fnum, result, 1)
            FileClose(fnum)

            result.xpath = "تم العثور علي ملف التنشيط"


            write_log("activat  ===  5 ")

        Else

            result.xpath = "لم يتم العثور علي ملف التنشيط"

            fnum = FreeFile()
            FileOpen(fnum, mypath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
            FilePut(fnum, result, 1)
            FileClose(fnum)

            result.xpath = "لم يتم العثور علي ملف التنشيط"

            fnum = FreeFile()
            FileOpen(fnum, mypath & "\act_.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
            FilePut(fnum, result, 1)
            FileClose(fnum)

            write_log("لم يتم العثور علي ملف التنشيط")
            write_log("activat  ===  6 ")
            Exit Sub

        End If

        result.xpath = "جاري تنزيل ملف التنشيط"

        fnum = FreeFile()
        FileOpen(fnum, mypath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
        FilePut(fnum, result, 1)
        FileClose(fnum)

        write_log("activat  ===  7 ")

        ' The helper is downloaded under this name into mypath and renamed only after both checks
        ' succeed.
        xsec_file = "autoactiv002.ttt"
        write_log("activat  ===   8 " & xsec_file)
        Dim sw_down_sec As Boolean
        sw_down_sec = down_sec(xsec_file, mypath, actV_User, actV_Pass, actV_Server)
        write_log("activat  ===   8 " & CStr(sw_down_sec))

        Dim xa As Integer
        xa = 0

        ' Success needs both the download and the earlier get_sec result. Otherwise the failure
        ' status goes to both status files, but execution continues.
        If sw_down_sec And xchk_sec1 = True Then

            result.xpath = "تم تنزيل ملف التنشيط"

            fnum = FreeFile()
            FileOpen(fnum, mypath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
            FilePut(fnum, result, 1)
            FileClose(fnum)


            write_log("activat  ===  9 ")

        Else


            result.xpath = "فشل انزال ملف التفعيل"

            fnum = FreeFile()
            FileOpen(fnum, mypath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
            FilePut(fnum, result, 1)
            FileClose(fnum)

            result.xpath = "فشل انزال ملف التفعيل"

            fnum = FreeFile()
            FileOpen(fnum, mypath & "\act_.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
            FilePut(fnum, result, 1)
            FileClose(fnum)

            write_log("فشل انزال ملف التفعيل")
            write_log("activat  ===  10 ")

        End If
        ' From here, an error jumps to L0, which writes Err.Description to act_.dat and then falls
        ' through to L1 for logging.
        On Error GoTo L0

        ' File.Move throws if the target exists, so the old autoactiv.exe is deleted first. The
        ' processes killed earlier keep it from being locked.
        If sw_down_sec And xchk_sec1 = True Then
            File.Delete(mypath & "autoactiv.exe")
            write_log("activat  ===  11 ")
            File.Move(mypath & xsec_file, mypath & "autoactiv.exe")
            write_log("activat  ===  12 ")


        End If

        ' Shell returns at once because Wait is False. The " 0" or " 1" argument passes tty on to
        ' the helper.
        If tty = 0 Then
            Call Shell(mypath & "autoactiv.exe" & " 0", AppWinStyle.NormalFocus, False, -1)
            write_log("activat  ===  13 ")
        Else
            Call Shell(mypath & "autoactiv.exe" & " 1", AppWinStyle.NormalFocus, False, -1)
            write_log("activat  ===  14 ")
        End If

        ' The final status goes to both files, so readers of either one see that the run finished.
        result.xpath = "تم انتهاء التفعيل"

        fnum = FreeFile()
        FileOpen(fnum, mypath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
        FilePut(fnum, result, 1)
        FileClose(fnum)

        result.xpath = "تم انتهاء التفعيل"

        fnum = FreeFile()
        FileOpen(fnum, mypath & "\act_.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
        FilePut(fnum, result, 1)
        FileClose(fnum)


        write_log("Do Activat End ")
        Exit Sub
' Reached only through On Error GoTo L0. It records the error text as the outcome and then runs
' into L1.
L0:
        result.xpath = Err.Description
        fnum = FreeFile()
        FileOpen(fnum, mypath & "\act_.dat", OpenMode.Random, , OpenShare.Shared, Len(result))
        FilePut(fnum, result, 1)
        FileClose(fnum)
' Reached by a jump from errors under GoTo L1, or by falling through from L0; either way, the
' error text is logged.
L1:
        write_log(Err.Description)
    End Sub
    ''' <summary>
    ''' Suffix passed to delete_all_file when old CDT files are cleared.
    ''' </summary>
    Public up_file_cdt As String
    ''' <summary>
    ''' Agreement flag. Set True directly when tty is not 0; otherwise read after the dialog closes.
    ''' </summary>
    Public xAGree As Boolean
    ''' <summary>
    ''' Credentials picked by the primary or fallback branch and reused by get_sec and down_sec.
    ''' </summary>
    Public actV_User, actV_Pass As String
    Public actV_Port As String
    Public actV_Server As String
End Module
