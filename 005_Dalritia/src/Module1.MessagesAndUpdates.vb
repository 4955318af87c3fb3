Partial Module Module1
    Dim xf As String
    Public xmsg_form As Integer
    Public Ymsg_User As String
    Public Ymsg_Pass As String
    Public Ymsg_folder As String
    Public Ymsg_Server As String


    Public Sub chk_msg2()

        write_log("Chk Message Start ")
        On Error GoTo log_error

        Dim xpath1 As String
        Dim program_message_ok As Boolean
        Dim customer_message_ok As Boolean
        Dim xfilename2 As String
        Dim xres As xresult_txt

        Dim xsubid1 As Short
        Dim ffs As Integer
        xpath1 = My.Application.Info.DirectoryPath


        xres.xpath = "جاري البحث عن الرسائل"

        ffs = FreeFile()
        FileOpen(ffs, xpath1 & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(xres))
        FilePut(ffs, xres, 1)
        FileClose(ffs)


        Dim temp_path As String


        temp_path = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath))


        ffs = FreeFile()
        FileOpen(ffs, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(xsubid1))
        FileGet(ffs, xsubid1, 1)
        FileClose(ffs)
        xf = "msg_" & Trim(Str(xsubid1 + 1)) & ".txt"


        xfilename2 = "cmsg_" & Trim(Str(fcust)) & ".txt"

        On Error Resume Next
        Kill(temp_path & xf)
        Kill(temp_path & xfilename2)

        On Error GoTo log_error

        Dim ftp_client As New tmkfun.Class1()
        program_message_ok = get_file(Ymsg_Server, Ymsg_User, Ymsg_Pass, "", "", xf)
        If Not program_message_ok Then
            Ymsg_Server = tmk_serverT & "/" & Ymsg_folder
            Ymsg_User = tmk_userT
            Ymsg_Pass = tmk_pass
            program_message_ok = get_file(Ymsg_Server, Ymsg_User, Ymsg_Pass, "", "", xf)
        End If
        If program_message_ok = True Then
            xres.xpath = "جاري تنزيل ملف الرساله"

            ffs = FreeFile()
            FileOpen(ffs, xpath1 & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(xres))
            FilePut(ffs, xres, 1)
            FileClose(ffs)
            program_message_ok = ftp_client.down_file(Ymsg_Server, xf, temp_path, Ymsg_User, Ymsg_Pass)
        End If

        customer_message_ok = get_file(Ymsg_Server, Ymsg_User, Ymsg_Pass, "", "", xfilename2)
        If Not customer_message_ok Then
            Ymsg_Server = tmk_serverT & "/" & Ymsg_folder
            Ymsg_User = tmk_userT
            Ymsg_Pass = tmk_pass
            customer_message_ok = get_file(Ymsg_Server, Ymsg_User, Ymsg_Pass, "", "", xfilename2)
        End If

        If customer_message_ok Then
            xres.xpath = "جاري تنزيل ملف الرساله"
            ffs = FreeFile()
            FileOpen(ffs, xpath1 & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(xres))
            FilePut(ffs, xres, 1)
            FileClose(ffs)
            customer_message_ok = ftp_client.down_file(Ymsg_Server, xfilename2, temp_path, Ymsg_User, Ymsg_Pass)
        End If

        If program_message_ok = True Then
            xres.xpath = "تم تنزيل ملف الرسالة"
            ffs = FreeFile()
            FileOpen(ffs, xpath1 & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(xres))
            FilePut(ffs, xres, 1)
            FileClose(ffs)


            xres.xpath = "تم تنزيل ملف الرسالة"


            If xmsg_form = 0 Then

            Else

            End If


        Else
            If xmsg_form = 0 Then

            Else

            End If

        End If
        write_log("Chk Message End ")
        Exit Sub
log_error:
        write_log(Err.Description)

    End Sub
    Public Sub chk_update()

        On Error GoTo log_error
        write_log("Chk Updata Start ")
        Dim xms As xdist_s
        Dim xnum_pro As Short
        Dim xd5 As ztype
        Dim local_update_folder As String
        Dim xserver As String
        Dim instance_part As String
        Dim xdir1 As String
        Dim xres As xresult_txt
        Dim xip As String
        Dim backslash_position As Integer
        Dim ys As Integer
        Dim xprg As String
        Dim xlen As Integer
        Dim file_number As Integer
        Dim ffs As Integer
        Dim xpath As String
        Dim xfile As String
        Dim xmsg1 As ymsg
        Dim xmsg2 As ymsg

        Dim ftp_client As New tmkfun.Class1()


        xpath = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath))

        xres.xpath = "جاري البحث عن التحديثات"
        file_number = FreeFile()
        FileOpen(file_number, xpath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(xres))
        FilePut(file_number, xres, 1)
        FileClose(file_number)

        write_log("Chk Updata 1 ")

        On Error Resume Next
        Kill(xpath & "activ.dat")

        On Error GoTo log_error
        Dim xfind As String

        xfind = "Solrilio_sec.rar"

        Dim pp() As System.Diagnostics.Process

        pp = System.Diagnostics.Process.GetProcesses
        For ys = 0 To pp.Length - 1
            If pp(ys).ProcessName = "autoactiv" Then
                pp(ys).Kill()
            End If
        Next

        write_log("Chk Updata 2 ")

        file_number = FreeFile()
        FileOpen(file_number, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(xnum_pro))
        FileGet(file_number, xnum_pro, 1)
        FileClose(file_number)
        file_number = FreeFile()
        FileOpen(file_number, My.Application.Info.DirectoryPath & "\datacon" & Trim(Str(xnum_pro + 1)) & ".stk", OpenMode.Random, , , Len(xd5))
        FileGet(file_number, xd5, 1)
        FileClose(file_number)

        Dim catalog As String
        catalog = decod_txt(Trim(xd5.xdata))
        xserver = decod_txt(Trim(xd5.xserver))
        xip = decod_txt(Trim(xd5.xip))

        If (InStr(1, Trim(xserver), "\", CompareMethod.Binary)) > 0 Then

            backslash_position = InStr(1, Trim(xserver), "\", CompareMethod.Binary)

            instance_part = Mid$(Trim(xserver), backslash_position, Len(Trim(xserver)) - backslash_position + 1)

        Else
            instance_part = ""
        End If
        xserver = Trim(xip) & instance_part

        write_log("Chk Updata 3 ")

        ffs = FreeFile()
        FileOpen(ffs, My.Application.Info.DirectoryPath & "\bian5.FIL", OpenMode.Random, , , Len(xms))
        FileGet(ffs, xms, 1)
        FileClose(ffs)

        write_log("Chk Updata 4 ")

        local_update_folder = Trim(xms.xpath)

        If Microsoft.VisualBasic.Right(local_update_folder, 1) <> "\" Then
            local_update_folder = Trim(local_update_folder & "\")
        End If

        local_update_folder = local_update_folder & "Update"

        xdir1 = Dir(local_update_folder, FileAttribute.Directory)

        If Trim(xdir1) = "" Then
            MkDir(local_update_folder)
        End If

        If Microsoft.VisualBasic.Right(local_update_folder, 1) <> "\" Then
            local_update_folder = Trim(local_update_folder & "\")
        End If

        xprg = get_prgname(xnum_pro + 1, 1)

        xlen = Len(xprg)


        write_log("Chk Updata 5 ")

        xfile = ""
        If xfile = "" Or Microsoft.VisualBasic.Left(xfile, 3) = "XXX" Then
            xfile = get_update(xprg, local_update_folder, xnum_pro + 1, Upd_User, Upd_Pass)

            If xfile = "" Or Microsoft.VisualBasic.Left(xfile, 3) = "XXX" Then
                Upd_Server = tmk_server & "/" & Upd_folder
                Upd_User = tmk_user
                Upd_Pass = tmk_pass
                xfile = get_update(xprg, local_update_folder, xnum_pro + 1, Upd_User, Upd_Pass)
            End If
        End If

        If xfile = "" Or Microsoft.VisualBasic.Left(xfile, 3) = "XXX" Then

            xmsg1.mss = "تم"
            ffs = FreeFile()
            FileOpen(ffs, xpath & "chk_upt.dat", OpenMode.Random, , OpenShare.Shared, Len(xmsg1))
            FilePut(ffs, xmsg1, 1)
            FileClose(ffs)
            write_log("لا بوجد اصدار احدث من برنامج تمكين .. يمكن عمل تحديث الان")
        Else
            xmsg2.mss = "بوجد اصدار احدث من برنامج تمكين .. يمكن عمل تحديث الان"
            ffs = FreeFile()
            FileOpen(ffs, xpath & "chk_upt.dat", OpenMode.Random, , OpenShare.Shared, Len(xmsg2))
            FilePut(ffs, xmsg2, 1)
            FileClose(ffs)
            write_log("بوجد اصدار احدث من برنامج تمكين .. يمكن عمل تحديث الان")

        End If

        xres.xpath = "تم البحث عن التحديثات"
        file_number = FreeFile()
        FileOpen(file_number, xpath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(xres))
        FilePut(file_number, xres, 1)
        FileClose(file_number)

        write_log("Chk updata End ")
        End

        Exit Sub
log_error:
        write_log(Err.Description)

    End Sub


    Public Sub dwn_update()

        On Error GoTo log_error
        write_log("down Updata Start ")
        Dim xms As xdist_s
        Dim xnum_pro As Short
        Dim xd5 As ztype
        Dim local_update_folder As String
        Dim xserver As String
        Dim instance_part As String
        Dim xdir1 As String
        Dim xres As xresult_txt
        Dim xip As String
        Dim backslash_position As Integer
        Dim xprg As String
        Dim xlen As Integer
        Dim file_number As Integer
        Dim ffs As Integer
        Dim xpath As String
        Dim xfile As String
        Dim xmsg1 As ymsg

        Dim ftp_client As New tmkfun.Class1()

        xpath = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath))

        xres.xpath = "جاري البحث عن التحديثات"
        file_number = FreeFile()
        FileOpen(file_number, xpath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(xres))
        FilePut(file_number, xres, 1)
        FileClose(file_number)
        On Error Resume Next
        Kill(xpath & "down_u.dat")
        On Error GoTo log_error
        write_log("down Updata 2 ")

        file_number = FreeFile()
        FileOpen(file_number, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(xnum_pro))
        FileGet(file_number, xnum_pro, 1)
        FileClose(file_number)


        file_number = FreeFile()
        FileOpen(file_number, My.Application.Info.DirectoryPath & "\datacon" & Trim(Str(xnum_pro + 1)) & ".stk", OpenMode.Random, , , Len(xd5))
        FileGet(file_number, xd5, 1)
        FileClose(file_number)

        write_log("down Updata 3 ")

        Dim catalog As String
        catalog = decod_txt(Trim(xd5.xdata))
        xserver = decod_txt(Trim(xd5.xserver))
        xip = decod_txt(Trim(xd5.xip))

        If (InStr(1, Trim(xserver), "\", CompareMethod.Binary)) > 0 Then

            backslash_position = InStr(1, Trim(xserver), "\", CompareMethod.Binary)

            instance_part = Mid$(Trim(xserver), backslash_position, Len(Trim(xserver)) - backslash_position + 1)

        Else
            instance_part = ""
        End If
        xserver = Trim(xip) & instance_part


        ffs = FreeFile()
        FileOpen(ffs, My.Application.Info.DirectoryPath & "\bian5.FIL", OpenMode.Random, , , Len(xms))
        FileGet(ffs, xms, 1)
        FileClose(ffs)

        write_log("down Updata 4 ")

        local_update_folder = Trim(xms.xpath)

        If Microsoft.VisualBasic.Right(local_update_folder, 1) <> "\" Then
            local_update_folder = Trim(local_update_folder & "\")
        End If

        local_update_folder = local_update_folder & "Update"

        xdir1 = Dir(local_update_folder, FileAttribute.Directory)

        If Trim(xdir1) = "" Then
            MkDir(local_update_folder)
        End If

        If Microsoft.VisualBasic.Right(local_update_folder, 1) <> "\" Then
            local_update_folder = Trim(local_update_folder & "\")
        End If

        xprg = get_prgname(xnum_pro + 1, 1)

        write_log("down Updata 5 ")

        xlen = Len(xprg)

        Dim xad3 As Integer

        xad3 = 0
        xfile = ""
        write_log("down Updata 6 ")
        If xfile = "" Or Microsoft.VisualBasic.Left(xfile, 3) = "XXX" Then
            xad3 = 1

            xfile = get_update(xprg, local_update_folder, xnum_pro + 1, Upd_User, Upd_Pass)
            If xfile = "" Or Microsoft.VisualBasic.Left(xfile, 3) = "XXX" Then
                Upd_Server = tmk_server & "/" & Upd_folder
                Upd_User = tmk_user
                Upd_Pass = tmk_pass
                xfile = get_update(xprg, local_update_folder, xnum_pro + 1, Upd_User, Upd_Pass)
            End If
        End If

        If xfile = "" Or Microsoft.VisualBasic.Left(xfile, 3) = "XXX" Then
            xmsg1.mss = "تم"
            ffs = FreeFile()
            FileOpen(ffs, xpath & "down_u.dat", OpenMode.Random, , OpenShare.Shared, Len(xmsg1))
            FilePut(ffs, xmsg1, 1)
            FileClose(ffs)
            write_log("لا بوجد اصدار احدث من برنامج تمكين .. يمكن عمل تحديث الان")
        Else

            xdir1 = Dir(local_update_folder & xfile, FileAttribute.Normal)
            If xdir1 = "" Then

                write_log(" بوجد اصدار احدث من برنامج تمكين .. يمكن عمل تحديث الان")
                write_log(xfile)
                write_log(local_update_folder)
                Dim xres22 As Boolean


                xres22 = ftp_client.down_updl(xfile, local_update_folder, Upd_Server, Upd_User, Upd_Pass)

                xres.xpath = "تم البحث عن التحديثات"
                file_number = FreeFile()
                FileOpen(file_number, xpath & "result.dat", OpenMode.Random, , OpenShare.Shared, Len(xres))
                FilePut(file_number, xres, 1)
                FileClose(file_number)

                write_log(" تنزيل التحديث" & xres22)

            End If


        End If
        write_log("down updata End ")
        End

        Exit Sub
log_error:
        write_log(Err.Description)
    End Sub

End Module
