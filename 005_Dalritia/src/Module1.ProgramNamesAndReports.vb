Imports System.IO
Imports ADODB
Partial Module Module1
    Public yp_rep_User As String
    Public yp_rep_Pass As String
    Public yp_rep_folder As String
    Public yp_rep_Server As String

    Function chk_update_T() As String
        On Error GoTo err_
        Dim xpath1 As String
        Dim xres1 As String
        Dim xrec As xdist_s
        Dim xres As ztype
        Dim program_name As String
        Dim program_number As Short
        Dim backslash_position As Integer
        Dim instance_part As String
        Dim xcurprnlen As Integer
        chk_update_T = ""
        '=====================================================================chk from data file

        write_log("Chk Updata Tmp Start ")
        Dim ftp_client As New tmkfun.Class1
        xpath1 = IIf(Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath))
        Dim result_txt As xresult_txt
        result_txt.xpath = "جاري البحث عن التحديثات"
        Dim xfn As Integer
        xfn = FreeFile()
        On Error Resume Next
        xfn = FreeFile()
        FileOpen(xfn, My.Application.Info.DirectoryPath & "\" & "bian3.FIL", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(program_number))
        FileGet(xfn, program_number, 1)
        FileClose(xfn)
        xfn = FreeFile()
        FileOpen(xfn, My.Application.Info.DirectoryPath & "\" & "datacon" & Trim(Str(program_number + 1)) & ".stk", OpenMode.Random, OpenAccess.Default, OpenShare.Default, Len(xres))
        FileGet(xfn, xres, 1)
        FileClose(xfn)
        Dim catalog As String
        Dim xserver As String
        Dim xip As String

        catalog = decod_txt(Trim(xres.xdata))
        xserver = decod_txt(Trim(xres.xserver))
        xip = decod_txt(Trim(xres.xip))
        If InStr(1, Trim(xserver), "\") > 0 Then
            backslash_position = InStr(1, Trim(xserver), "\")
            instance_part = Mid(Trim(xserver), backslash_position, Len(Trim(xserver)) - backslash_position + 1)
        Else
            instance_part = ""
        End If

        xserver = Trim(xip) & Trim(instance_part)
        xfn = FreeFile()
        FileOpen(xfn, My.Application.Info.DirectoryPath & "\" & "bian5.FIL", OpenMode.Random, OpenAccess.Default, OpenShare.Default, Len(xrec))
        FileGet(xfn, xrec, 1)
        FileClose(xfn)
        xpath1 = Trim(xrec.xpath)
        If Right(xpath1, 1) <> "\" Then xpath1 = Trim(xpath1 & "\")
        xpath1 = xpath1 & "Update"
        xres1 = Dir(xpath1, FileAttribute.Directory)
        If Trim(xres1) = "" Then
            MkDir(xpath1)
        End If
        If Right(xpath1, 1) <> "\" Then xpath1 = Trim(xpath1 & "\")
        xres1 = Dir(xpath1 & "normal", FileAttribute.Directory)
        If Trim(xres1) = "" Then
            MkDir(xpath1 & "normal")
        End If
        program_name = get_prgname(program_number + 1, 1)
        xcurprnlen = Len(program_name)
        xres1 = get_updateT(program_name, xpath1 & "normal", program_number + 1)
        If xres1 = "" Or Left(xres1, 3) = "XXX" Then
            chk_update_T = ""
        Else
            chk_update_T = xres1
        End If

out_:
        write_log("Chk updata End ")
        Exit Function
err_:
        write_log(Err.Description)
    End Function

    Function get_prgname(ByVal xprg_type As Integer, ByVal xtyp As Integer) As String

        If xprg_type = 1 Then
            get_prgname = "pharm"
        ElseIf xprg_type = 2 Then
            get_prgname = "drugs"
        ElseIf xprg_type = 3 Then
            get_prgname = "cloth"
        ElseIf xprg_type = 4 Then
            get_prgname = "perfu"
        ElseIf xprg_type = 5 Then
            get_prgname = "labs"
        ElseIf xprg_type = 6 Then
            get_prgname = "house"
        ElseIf xprg_type = 7 Then
            get_prgname = "const"
        ElseIf xprg_type = 8 Then
            get_prgname = "mobil"
        ElseIf xprg_type = 9 Then
            get_prgname = "shose"
        ElseIf xprg_type = 10 Then
            get_prgname = "libra"
        ElseIf xprg_type = 11 Then
            get_prgname = "tmken"
        ElseIf xprg_type = 12 Then
            get_prgname = "empaf"
        ElseIf xprg_type = 13 Then
            get_prgname = "compu"
        ElseIf xprg_type = 14 Then
            get_prgname = "gomla"
        ElseIf xprg_type = 15 Then
            get_prgname = "smrkt"
        ElseIf xprg_type = 16 Then
            get_prgname = "distr"
        ElseIf xprg_type = 17 Then
            get_prgname = "resta"
        ElseIf xprg_type = 18 Then
            get_prgname = "spare"
        ElseIf xprg_type = 19 Then
            get_prgname = "clinc"
        ElseIf xprg_type = 20 Then
            get_prgname = "gld_s" 'golden shop
        ElseIf xprg_type = 21 Then
            get_prgname = "elc_s" 'electronic shop
        ElseIf xprg_type = 22 Then
            get_prgname = "eli_s" 'electronic instoor shop
        ElseIf xprg_type = 23 Then
            get_prgname = "galar" 'gallary
        ElseIf xprg_type = 24 Then
            get_prgname = "healt" 'healthy products
        ElseIf xprg_type = 25 Then
            get_prgname = "furni" 'furniture
        ElseIf xprg_type = 26 Then
            get_prgname = "mater" 'material
        ElseIf xprg_type = 27 Then
            get_prgname = "clogo" 'clothes go
        ElseIf xprg_type = 29 Then
            get_prgname = "glass"
        ElseIf xprg_type = 20 Then
            get_prgname = "cosmo"
        ElseIf xprg_type = 32 Then
            get_prgname = "Gold"
        ElseIf xprg_type = 33 Then
            get_prgname = "CarSpr" 'car spare parts
        ElseIf xprg_type = 37 Then
            get_prgname = "Sport"
        ElseIf xprg_type = 36 Then
            get_prgname = "Clup"
        ElseIf xprg_type = 38 Then
            get_prgname = "Clogs"
        ElseIf xprg_type = 39 Then
            get_prgname = "bal"
        ElseIf xprg_type = 40 Then
            get_prgname = "eyec"
        ElseIf xprg_type = 41 Then
            get_prgname = "clinc"
        ElseIf xprg_type = 42 Then
            get_prgname = "clincx"
        ElseIf xprg_type = 43 Then
            get_prgname = "trans" 'children prame
        ElseIf xprg_type = 44 Then
            get_prgname = "trann" 'trann food
        ElseIf xprg_type = 45 Then
            get_prgname = "custm"
        ElseIf xprg_type = 46 Then
            get_prgname = "restT"
        ElseIf xprg_type = 46 Then
            get_prgname = "Build" 'building material
        ElseIf xprg_type = 47 Then
            get_prgname = "Tclinic" 'Tclinic easy
        ElseIf xprg_type = 48 Then
            get_prgname = "ners"
        ElseIf xprg_type = 49 Then
            get_prgname = "fish" 'fihs 
        End If
        If xtyp = 1 Then
            Exit Function
        Else
            get_prgname = get_prgname & "T"
        End If
out_:
        Exit Function
    End Function
    Function get_prgname2(ByVal xprg_type As Integer, ByVal xtyp As Integer) As String

        If xprg_type = 1 Then
            get_prgname2 = "pharm"
        ElseIf xprg_type = 2 Then
            get_prgname2 = "drugs"
        ElseIf xprg_type = 3 Then
            get_prgname2 = "cloth"
        ElseIf xprg_type = 4 Then
            get_prgname2 = "perfu"
        ElseIf xprg_type = 5 Then
            get_prgname2 = "labs"
        ElseIf xprg_type = 6 Then
            get_prgname2 = "house"
        ElseIf xprg_type = 7 Then
            get_prgname2 = "const"
        ElseIf xprg_type = 8 Then
            get_prgname2 = "mobil"
        ElseIf xprg_type = 9 Then
            get_prgname2 = "shose"
        ElseIf xprg_type = 10 Then
            get_prgname2 = "libra"
        ElseIf xprg_type = 11 Then
            get_prgname2 = "tmken"
        ElseIf xprg_type = 12 Then
            get_prgname2 = "empaf"
        ElseIf xprg_type = 13 Then
            get_prgname2 = "compu"
        ElseIf xprg_type = 14 Then
            get_prgname2 = "gomla"
        ElseIf xprg_type = 15 Then
            get_prgname2 = "smrkt"
        ElseIf xprg_type = 16 Then
            get_prgname2 = "distr"
        ElseIf xprg_type = 17 Then
            get_prgname2 = "resta"
        ElseIf xprg_type = 18 Then
            get_prgname2 = "spare"
        ElseIf xprg_type = 19 Then
            get_prgname2 = "clinc"
        ElseIf xprg_type = 20 Then
            get_prgname2 = "gld_s" 'golden shop
        ElseIf xprg_type = 21 Then
            get_prgname2 = "elc_s" 'electronic shop
        ElseIf xprg_type = 22 Then
            get_prgname2 = "eli_s" 'electronic instoor shop
        ElseIf xprg_type = 23 Then
            get_prgname2 = "galar" 'gallary
        ElseIf xprg_type = 24 Then
            get_prgname2 = "healt" 'healthy products
        ElseIf xprg_type = 25 Then
            get_prgname2 = "furni" 'furniture
        ElseIf xprg_type = 26 Then
            get_prgname2 = "mater" 'material
        ElseIf xprg_type = 27 Then
            get_prgname2 = "clogo" 'clothes go
        ElseIf xprg_type = 29 Then
            get_prgname2 = "glass"
        ElseIf xprg_type = 20 Then
            get_prgname2 = "cosmo"
        ElseIf xprg_type = 32 Then
            get_prgname2 = "Gold"
        ElseIf xprg_type = 33 Then
            get_prgname2 = "CarSpr" 'car spare parts
        ElseIf xprg_type = 37 Then
            get_prgname2 = "Sport"
        ElseIf xprg_type = 36 Then
            get_prgname2 = "Clup"
        ElseIf xprg_type = 38 Then
            get_prgname2 = "Clogs"
        ElseIf xprg_type = 39 Then
            get_prgname2 = "bal"
        ElseIf xprg_type = 40 Then
            get_prgname2 = "eyec"
        ElseIf xprg_type = 41 Then
            get_prgname2 = "clinc"
        ElseIf xprg_type = 42 Then
            get_prgname2 = "clincx"
        ElseIf xprg_type = 43 Then
            get_prgname2 = "trans" 'children prame
        ElseIf xprg_type = 44 Then
            get_prgname2 = "trann" 'trann food
        ElseIf xprg_type = 45 Then
            get_prgname2 = "custm"
        ElseIf xprg_type = 46 Then
            get_prgname2 = "restT"
        ElseIf xprg_type = 46 Then
            get_prgname2 = "Build" 'building material
        ElseIf xprg_type = 47 Then
            get_prgname2 = "Tclinic" 'Tclinic easy
        ElseIf xprg_type = 48 Then
            get_prgname2 = "ners"
        ElseIf xprg_type = 49 Then
            get_prgname2 = "fish" 'fihs 
        End If
        If xtyp = 1 Then
            Exit Function
        Else
            get_prgname2 = get_prgname2 & "T"
        End If
out_:
        Exit Function
    End Function

    Sub down_report()
        write_log("down report Start ")
        On Error GoTo err_
        Dim xdir1 As String
        Dim result_txt As xresult_txt
        Dim xfn As Integer
        Dim xres As Boolean
        Dim xresd As Boolean

        Dim xresf As Boolean
        Dim xresdf As Boolean
        xdir1 = IIf(Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath))

        On Error Resume Next
        Kill(xdir1 & "rpt_.dat")
        xf = "Barcode_sit.exe"
        result_txt.xpath = "جاري البحث عن ملفات اعداد الباركود"
        xfn = FreeFile()
        FileOpen(xfn, xdir1 & "\" & "result.dat", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(result_txt))
        FilePut(xfn, result_txt, 1)
        FileClose(xfn)
        write_log("down _rep get start")
        write_log("down _rep " & xf)
        yp_rep_Server = tmk_server & "/" & yp_rep_folder
        yp_rep_User = tmk_user
        yp_rep_Pass = tmk_pass
        xres = get_file(yp_rep_Server, yp_rep_User, yp_rep_Pass, "", xdir1, xf)
        write_log("down _rep " & xres)

        If xres = False Then
            yp_rep_Server = tmk_serverT & "/" & yp_rep_folder
            yp_rep_User = tmk_userT
            yp_rep_Pass = tmk_pass
            xres = get_file(yp_rep_Server, yp_rep_User, yp_rep_Pass, "", xdir1, xf)
        End If
        xf = "Bar_sit.mdb"
        write_log("down _rep " & xf)
        xresd = get_file(yp_rep_Server, yp_rep_User, yp_rep_Pass, "", xdir1, xf)
        write_log("down _rep get data " & xresd)
        If xres = True And xresd = True Then
            result_txt.xpath = "جاري تنزيل اعدادات الباركود"
            xfn = FreeFile()
            FileOpen(xfn, xdir1 & "\" & "result.dat", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(result_txt))
            FilePut(xfn, result_txt, 1)
            FileClose(xfn)
            xf = "Barcode_sit.exe"
            write_log("down _rep 455 ")
            xresf = New tmkfun.Class1().down_file(yp_rep_Server, xf, xdir1, yp_rep_User, yp_rep_Pass)
            write_log("down _rep  455 " & xresf)
            xf = "Bar_sit.mdb"
            write_log("down _rep  555 ")
            write_log("down _rep " & xf)
            xresdf = New tmkfun.Class1().down_file(yp_rep_Server, xf, xdir1, yp_rep_User, yp_rep_Pass)
            write_log("down _rep  555 " & xresdf)
        End If
        If xresf = True And xresdf = True Then
            result_txt.xpath = "تم انزال اعدادات الباركود"
            xfn = FreeFile()
            FileOpen(xfn, xdir1 & "\" & "result.dat", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(result_txt))
            FilePut(xfn, result_txt, 1)
            FileClose(xfn)
        Else
            result_txt.xpath = "فشل انزال اعدادات الباركود"
            xfn = FreeFile()
            FileOpen(xfn, xdir1 & "\" & "result.dat", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(result_txt))
            FilePut(xfn, result_txt, 1)
            FileClose(xfn)
        End If
        result_txt.xpath = Err.Description
        xfn = FreeFile()
        FileOpen(xfn, xdir1 & "\" & "rpt_.dat", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(result_txt))
        FilePut(xfn, result_txt, 1)
        FileClose(xfn)
        Exit Sub
err_:
        write_log("down _rep " & Err.Description)
        result_txt.xpath = "فشل انزال اعدادات الباركود"
        xfn = FreeFile()
        FileOpen(xfn, xdir1 & "\" & "result.dat", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(result_txt))
        FilePut(xfn, result_txt, 1)
        FileClose(xfn)
        result_txt.xpath = Err.Description
        xfn = FreeFile()
        FileOpen(xfn, xdir1 & "\" & "rpt_.dat", OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(result_txt))
        FilePut(xfn, result_txt, 1)
        FileClose(xfn)
    End Sub
End Module
