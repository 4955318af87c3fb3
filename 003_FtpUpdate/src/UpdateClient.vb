Imports System.IO
Imports System.Net

Public Class UpdateClient
    Public xpath As Integer
    Public mvarCurrentDrive As Byte
    Public Function FtpUploadFile(ByVal filetoupload As String, ByVal ftpuri As String, ByVal ftpusername As String, ByVal ftppassword As String) As String
        Dim ftpwebrequest As FtpWebRequest = DirectCast(FtpWebRequest.Create(ftpuri), FtpWebRequest)
        ftpwebrequest.Timeout = 20000
        ftpwebrequest.Method = WebRequestMethods.Ftp.UploadFile
        ftpwebrequest.Credentials = New NetworkCredential(ftpusername, ftppassword)
        ftpwebrequest.UsePassive = True
        Dim filecontents As Byte() = File.ReadAllBytes(filetoupload)
        ftpwebrequest.ContentLength = filecontents.Length
        Using requestStream As Stream = ftpwebrequest.GetRequestStream()
            requestStream.Write(filecontents, 0, filecontents.Length)
            requestStream.Close()
        End Using
        ftpwebrequest.GetResponse().Close()
        Return "ok"
    End Function


    Public Function uploadFileUsingFTP(ByVal CompleteFTPPath As String, ByVal CompleteLocalPath As String, ByVal new_name As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
        On Error GoTo ERR1
        Dim objFtpReq As Net.FtpWebRequest
        Dim objFtpRes As Net.FtpWebResponse
        Dim objFileStream As System.IO.FileStream
        Dim FileInfo As System.IO.FileInfo


        'TO GET FILE NAME
        If new_name = "" Then
            FileInfo = New System.IO.FileInfo(CompleteLocalPath)
            new_name = FileInfo.Name
        End If


        'CREATING FTP REQUEST STRING
        objFtpReq = WebRequest.Create(CompleteFTPPath & "/" & new_name)
        objFtpReq.Method = Net.WebRequestMethods.Ftp.UploadFile

        objFtpReq.Credentials = New Net.NetworkCredential(UName, PWD)
        objFileStream = System.IO.File.OpenRead(CompleteLocalPath)
        Dim buffer(CInt(objFileStream.Length) - 1) As Byte
        objFileStream.Read(buffer, 0, buffer.Length)
        objFileStream.Close()
        objFileStream = Nothing

        'UPLOADING FILE INTO FTP
        Dim objStream As System.IO.Stream = objFtpReq.GetRequestStream
        objStream.Write(buffer, 0, buffer.Length)
        objStream.Close()
        objFtpReq.GetResponse().Close()

        System.Threading.Thread.Sleep(5000)
        objFtpReq = Nothing
        Return True
ERR1:
        Return False
    End Function

    Public Function get_file(ByVal xsvr As String, ByVal xuser As String, ByVal xpass As String, ByVal yt As String, ByVal path As String, ByVal xfile As String) As Boolean
        up_file = ""
        Dim arr() As String
        Dim listing_line As String
        Dim xc, px, len_f As Integer
        Dim xup_d, xcompt As Date
        Dim objftp As FtpWebRequest
        objftp = WebRequest.Create(xsvr)
        Dim objResponse As FtpWebResponse
        Dim reader As System.IO.StreamReader
        Dim strLine As String
        Dim stream As System.IO.Stream
        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        objftp.Proxy = proxyObjekt
        objftp.Credentials = New Net.NetworkCredential(xuser, xpass)
        objftp.Method = Net.WebRequestMethods.Ftp.ListDirectoryDetails
        On Error GoTo error_g
        objResponse = objftp.GetResponse()
        stream = objResponse.GetResponseStream()
        reader = New System.IO.StreamReader(stream)
        Dim xfileF As String = yt
        len_f = Len(xfile)
        xup_d = #1/1/2004#
        get_file = False
        Do
            strLine = reader.ReadLine
            If Len(strLine) < 1 Then Exit Do
            arr = Split(strLine, vbCrLf)
            For xc = 0 To UBound(arr)
                If Len(arr(xc)) > 0 Then
                    listing_line = arr(xc)
                    px = InStr(1, listing_line, xfile)
                    If px > 0 Then
                        up_file = Mid(listing_line, px, len_f)
                        If up_file = xfile Then
                            get_file = True
                            GoTo close_listing
                        End If
                    End If
                End If
            Next xc
        Loop
close_listing:
        reader.Close()
        objResponse.Close()
        Exit Function
error_g:
        get_file = False
    End Function
    Public Function get_update(ByVal yt As String, ByVal path As String, ByVal prg As Integer) As String
        up_file = ""
        On Error GoTo upError
        Dim arr() As String
        Dim xc, px, len_f As Integer
        Dim listing_line, file_n As String
        Dim x_date, x_dated As Date
        Dim objftp As FtpWebRequest
        objftp = WebRequest.Create("ftp://updates.example")
        Dim objResponse As FtpWebResponse
        Dim reader As System.IO.StreamReader
        Dim strLine As String
        Dim stream As System.IO.Stream
        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        objftp.Proxy = proxyObjekt
        objftp.Credentials = New Net.NetworkCredential("update.user@updates.example", My.Settings.UpdatePassword)
        objftp.Method = Net.WebRequestMethods.Ftp.ListDirectoryDetails ' gives list of files with details like size and date modified
        objResponse = objftp.GetResponse()
        stream = objResponse.GetResponseStream()
        reader = New System.IO.StreamReader(stream)
        Dim year_n, month_n, day_n, min_n As Integer
        Dim hour_n, len_y, sec_n As Integer
        Dim xd_z, xd_t, xd_dd As Date
        len_y = Len(yt)
        x_dated = #1/1/2004#
        Do
            strLine = reader.ReadLine
            If Len(strLine) < 1 Then Exit Do
            arr = Split(strLine, vbCrLf)
            For xc = 0 To UBound(arr)
                If Len(arr(xc)) > 0 Then
                    listing_line = arr(xc)
                    If InStr(UCase(listing_line), UCase(yt)) > 0 Then
                        px = InStr(1, UCase(listing_line), UCase(yt))
                        file_n = Mid(listing_line, px, 28 + len_y)
                        year_n = CInt(Mid(Trim(file_n), len_y + 1, 4))
                        month_n = CInt(Mid(Trim(file_n), len_y + 6, 2))
                        day_n = CInt(Mid(Trim(file_n), len_y + 9, 2))
                        hour_n = CInt(Mid(Trim(file_n), len_y + 12, 2))
                        min_n = CInt(Mid(Trim(file_n), len_y + 15, 2))
                        xd_z = DateSerial(year_n, month_n, day_n)
                        xd_t = TimeSerial(hour_n, min_n, sec_n)
                        xd_dd = xd_z & " " & xd_t
                        If xd_dd > x_dated Then
                            x_dated = xd_dd
                            up_file = file_n
                        End If
                    End If
                End If
            Next xc
        Loop
        xu_date = x_dated
        Dim p As String = path
        If Right(p, 1) <> "\" Then
            p = Trim(p & "\")
        End If
        p = p
        Dim file_number As Integer
        Dim x_dd As New my_date
        file_number = FreeFile()
        If Dir(p & "Update" & Trim(Str(prg)) & ".TAM") = "" Then
        Else
            FileOpen(file_number, p & "Update" & Trim(Str(prg)) & ".TAM", OpenMode.Random, , , Len(x_dd))
            FileGet(file_number, x_dd, 1)
            x_date = x_dd.xd
            FileClose(file_number) 'close del file up_date
        End If
        If xu_date > x_date Then
            get_update = up_file
        Else
            get_update = "XXX" & up_file
        End If
        reader.Close()
        objResponse.Close()
        Exit Function
upError:
        Return "XXX" & up_file
    End Function
    Public Function get_sec(ByVal yt As String, ByVal path As String, ByVal prg As Integer, ByVal xu As String, ByVal xp As String) As Boolean
        On Error GoTo upError
        Dim arr() As String
        Dim xc, px, len_f As Integer
        Dim sx, file_n As String
        Dim x_date, x_dated As Date
        Dim objftp As FtpWebRequest
        objftp = WebRequest.Create("ftp://updates.example")
        Dim objResponse As FtpWebResponse
        Dim reader As System.IO.StreamReader
        Dim strLine As String
        Dim stream As System.IO.Stream
        Dim total_f As Short
        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        objftp.Proxy = proxyObjekt
        objftp.Credentials = New Net.NetworkCredential(xu, xp)
        objftp.Method = Net.WebRequestMethods.Ftp.ListDirectoryDetails ' gives list of files with details like size and date modified
        objResponse = objftp.GetResponse()
        stream = objResponse.GetResponseStream()
        reader = New System.IO.StreamReader(stream)
        Dim y_f As String = yt
        Dim year_n, month_n, day_n, min_n As Integer
        Dim hour_n, len_y As Integer
        Dim xd_z, xd_t, xd_dd As Date
        len_y = Len(y_f)
        x_dated = #1/1/2004#
        Do
            strLine = reader.ReadLine
            If Len(strLine) < 1 Then Exit Do
            arr = Split(strLine, vbCrLf)
            For xc = 0 To UBound(arr)
                If Len(arr(xc)) > 0 Then
                    sx = arr(xc)
                    If InStr(sx, y_f) > 0 Then
                        px = InStr(1, sx, y_f)
                        total_f = InStr(1, sx, ".sec")
                        file_n = Mid(sx, px, total_f + 4 + len_y)
                        up_file = file_n
                        get_sec = down_file("ftp://updates.example", up_file, path, xu, xp)
                    End If
                End If
            Next xc
        Loop

        Return get_sec
upError:
        Return False
    End Function
    Public Function down_sec(ByVal xsec_f As String, ByVal down_p As String, ByVal yuser As String, ByVal ypass As String) As Boolean

        Dim fileData As Byte()
        Dim wclient As New WebClient

        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        wclient.Proxy = proxyObjekt

        wclient.Credentials = New NetworkCredential(yuser, ypass)
        'reads the file to be updated as byte array  

        Try
            If Not IsPlainFileName(xsec_f) Then
                Return False
            End If

            fileData = wclient.DownloadData("ftp://updates.example/" & xsec_f)


            'create a new file and write the updated contents into the file   
            Dim s As FileStream = File.Create(down_p & xsec_f)

            s.Write(fileData, 0, fileData.Length)
            s.Close()
        Catch ex As Exception

            Return False
        End Try
        Return True

    End Function


    Public Function down_file(ByVal xsvr As String, ByVal xsec_f As String, ByVal down_p As String, ByVal yuser As String, ByVal ypass As String) As Boolean
        Dim tx As String = xsec_f

        Dim fileData As Byte()
        Dim wclient As New WebClient
        wclient.Credentials = New NetworkCredential(yuser, ypass)

        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        wclient.Proxy = proxyObjekt
        Try
            If Not IsPlainFileName(xsec_f) Then
                Return False
            End If
            fileData = wclient.DownloadData(xsvr & "/" & xsec_f)
            Dim s As FileStream = File.Create(down_p & "\" & xsec_f)

            s.Write(fileData, 0, fileData.Length)
            s.Close()
        Catch ex As Exception

            Return False
        End Try
        Return True
    End Function
    Public Function down_updl(ByVal xsec_f As String, ByVal down_p As String, ByVal xserver As String, ByVal xuser_n As String, ByVal xpass As String) As Boolean
        Dim tx As String = xsec_f

        Dim fileData As Byte()
        Dim wclient As New WebClient

        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        wclient.Proxy = proxyObjekt
        wclient.Credentials = New NetworkCredential(xuser_n, xpass)
        'reads the file to be updated as byte array  
        If Not IsPlainFileName(xsec_f) Then
            Return False
        End If
        Try
            fileData = wclient.DownloadData(xserver & "/" & xsec_f)
            'create a new file and write the updated contents into the file   
            Dim s As FileStream = File.Create(down_p & xsec_f)

            s.Write(fileData, 0, fileData.Length)

            s.Close()

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    Public Function down_upd(ByVal xsec_f As String, ByVal down_p As String) As Boolean
        Dim tx As String = xsec_f

        Dim fileData As Byte()
        Dim wclient As New WebClient

        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        wclient.Proxy = proxyObjekt

        wclient.Credentials = New NetworkCredential("update.user@updates.example", My.Settings.UpdatePassword)
        'reads the file to be updated as byte array  
        If Not IsPlainFileName(xsec_f) Then
            Return False
        End If


        Try
            fileData = wclient.DownloadData("ftp://updates.example/" & xsec_f)
            'create a new file and write the updated contents into the file   
            Dim s As FileStream = File.Create(down_p & xsec_f)

            s.Write(fileData, 0, fileData.Length)

            s.Close()

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    Private Function IsPlainFileName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) OrElse name = "." OrElse name = ".." Then
            Return False
        End If
        Try
            Return Path.GetFileName(name) = name
        Catch ex As ArgumentException
            Return False
        End Try
    End Function
    Public Function down_updatep(ByVal xup_f As String, ByVal down_p As String) As Boolean
        Return down_upd(xup_f, down_p)
    End Function
    Public Function get_updateL(ByVal yt As String, ByVal path As String, ByVal prg As Integer) As String
        up_file = ""
        On Error GoTo upError
        Dim arr() As String
        Dim xc, px, len_f As Integer
        Dim listing_line, file_n As String
        Dim x_date, x_dated As Date
        Dim objftp As FtpWebRequest
        objftp = WebRequest.Create("ftp://" & My.Settings.UpdateLServer & "/Updates")
        Dim objResponse As FtpWebResponse
        Dim reader As System.IO.StreamReader
        Dim strLine As String
        Dim stream As System.IO.Stream
        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        objftp.Proxy = proxyObjekt
        objftp.Credentials = New Net.NetworkCredential("backup.user@backup.example", My.Settings.BackupPassword)

        objftp.Method = Net.WebRequestMethods.Ftp.ListDirectoryDetails ' gives list of files with details like size and date modified
        objResponse = objftp.GetResponse()
        stream = objResponse.GetResponseStream()
        reader = New System.IO.StreamReader(stream)
        Dim year_n, month_n, day_n, min_n As Integer
        Dim hour_n, len_y, sec_n As Integer
        Dim xd_z, xd_t, xd_dd As Date
        len_y = Len(yt)
        x_dated = #1/1/2004#
        Do
            strLine = reader.ReadLine
            If Len(strLine) < 1 Then Exit Do
            arr = Split(strLine, vbCrLf)
            For xc = 0 To UBound(arr)
                If Len(arr(xc)) > 0 Then
                    listing_line = arr(xc)
                    If InStr(listing_line, yt) > 0 Then
                        px = InStr(1, listing_line, yt)
                        file_n = Mid(listing_line, px, 28 + len_y)
                        year_n = CInt(Mid(Trim(file_n), len_y + 1, 4))
                        month_n = CInt(Mid(Trim(file_n), len_y + 6, 2))
                        day_n = CInt(Mid(Trim(file_n), len_y + 9, 2))
                        hour_n = CInt(Mid(Trim(file_n), len_y + 12, 2))
                        min_n = CInt(Mid(Trim(file_n), len_y + 15, 2))
                        xd_z = DateSerial(year_n, month_n, day_n)
                        xd_t = TimeSerial(hour_n, min_n, sec_n)
                        xd_dd = xd_z & " " & xd_t
                        If xd_dd > x_dated Then
                            x_dated = xd_dd
                            up_file = file_n
                        End If

                    End If
                End If
            Next xc
        Loop
        xu_date = x_dated
        Dim p As String = path
        If Right(p, 1) <> "\" Then
            p = Trim(p & "\")
        End If
        p = p
        Dim file_number As Integer
        Dim x_dd As New my_date
        file_number = FreeFile()

        If Dir(p & "Update" & Trim(Str(prg)) & ".TAM") = "" Then
        Else
            FileOpen(file_number, p & "Update" & Trim(Str(prg)) & ".TAM", OpenMode.Random, , , Len(x_dd))
            FileGet(file_number, x_dd, 1)
            x_date = x_dd.xd
            FileClose(file_number) 'close del file up_date
        End If
        If xu_date > x_date Then
            get_updateL = up_file
        Else
            get_updateL = "XXX" & up_file
        End If
        reader.Close()
        objResponse.Close()
        Exit Function
upError:
        Return "XXX" & up_file
    End Function



#Region " Rename Function "


    ' Specify the Server URL & the old file path & the New Name
    Public Function RenameFileOnServer(ByVal TheServerURL As String, _
                                       ByVal OldFile As String, _
                                       ByVal NewName As String) As Boolean


        ' Get the object used to communicate with the server.
        Dim request As FtpWebRequest = _
            DirectCast(WebRequest.Create(TheServerURL & OldFile), _
                       FtpWebRequest)


        request.Credentials = New NetworkCredential("activation.user@updates.example" _
                                                  , "<activation-password>")
        request.Method = WebRequestMethods.Ftp.Rename
        request.RenameTo = NewName
        Dim Response As FtpWebResponse
        Dim res As Boolean = False

        Try
            Response = _
                DirectCast(request.GetResponse(), FtpWebResponse)
            Dim scrapStr As String = Response.StatusDescription

            If Response.StatusCode = FtpStatusCode.FileActionOK Then
                'In case of success, an RFC code 250 is returned.
                res = True
            Else
                res = False
            End If

        Catch ex As Exception
            res = False
        End Try
        Return res
    End Function

#End Region '/ End Rename Function

#Region " Delete Files On Server "


    Public Function DeleteFileOnServer(ByVal TheServerURL As String, _
                                        ByVal OldFile As String) As Boolean


        ' Get the object used to communicate with the server.
        Dim request As FtpWebRequest = _
            DirectCast(WebRequest.Create(TheServerURL & OldFile), _
                       FtpWebRequest)


        request.Credentials = New NetworkCredential("activation.user@updates.example" _
                                                  , "<activation-password>")
        request.Method = WebRequestMethods.Ftp.DeleteFile
        Dim Response As FtpWebResponse
        Dim res As Boolean = False

        Try
            Response = _
                DirectCast(request.GetResponse(), FtpWebResponse)
            ' If there's no error. we have successfully deleted the file.
            Dim scrapStr As String = Response.StatusDescription

            If Response.StatusCode = FtpStatusCode.FileActionOK Then
                'In case of success, an RFC code 250 is returned.
                res = True
            Else
                res = False
            End If

        Catch ex As Exception
            res = False
        End Try
        Return res
    End Function

#End Region '/ End Delete Function
    Public Function deletefile(ByRef filepathinftp As String, ByRef password As String, ByRef username As String)
        Dim ftprequest As FtpWebRequest = FtpWebRequest.Create(filepathinftp)
        Try
            ftprequest.Credentials = New NetworkCredential(username, password)
            ftprequest.Method = WebRequestMethods.Ftp.DeleteFile
            Dim ftpresponse As FtpWebResponse = DirectCast(ftprequest.GetResponse(), FtpWebResponse)
            ftpresponse = DirectCast(ftprequest.GetResponse(), FtpWebResponse)
            ftpresponse.Close()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#Region " Get MAC Address "
    Public Function GetMAC() As String

        Dim MACs(0) As String
        Dim Num As Integer = 0
        Dim i As Integer
        Dim smac As String
        smac = ""
        For Each nic As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces

            ReDim Preserve MACs(Num)
            MACs(Num) = String.Format("{0}", nic.GetPhysicalAddress)
            If nic.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Ethernet Then
                If MACs(Num) <> "" Then
                    smac = Me.st_adrr(MACs(Num))
                    Exit For
                End If
            End If
            Num += 1
        Next
        Return (smac)
    End Function
    Public Function st_adrr(ByVal mac As String) As String
        Dim xx, halt As String
        halt = Mid(mac, 1, 2) & "-" & Mid(mac, 3, 2) & "-" & Mid(mac, 5, 2) & "-" & Mid(mac, 7, 2) & "-" & Mid(mac, 9, 2) & "-" & Mid(mac, 11, 2)
        xx = halt
        Return xx
    End Function
    Public Function GetMACup() As String

        Dim MACs(0) As String
        Dim Num As Integer = 0
        Dim i As Integer
        Dim smac As String
        smac = ""
        For Each nic As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces

            ReDim Preserve MACs(Num)
            MACs(Num) = String.Format("{0}", nic.GetPhysicalAddress)
            If nic.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up Then
                If MACs(Num) <> "" Then
                    smac = Me.st_adrr(MACs(Num))
                    Exit For
                End If
            End If
            Num += 1
        Next
        Return (smac)
    End Function
#End Region

    Public Structure cpu_data
        <VBFixedString(50)> Public proc_id As String
        <VBFixedString(50)> Public HardDiskId As String
        <VBFixedString(50)> Public mac_add As String
    End Structure
    Public Function chk_act(ByVal App_path As String) As Boolean
        Dim hdcollect As New cpu_data
        Dim obj
        Dim xact As Date

        Dim proc, HD_ser, t_procid, x_mac, x_fil As String
        Dim xperm As Boolean = False
        Dim xdo, xdj As Date, xnam As String
        x_mac = GetMACup()
        xpath = 1
        mvarCurrentDrive = 0

        t_procid = GetHDDInfoString()

        hdcollect.HardDiskId = IIf(xpath <> 0, IIf(t_procid = "", "[Not Present]", t_procid), "[Not Present]")

        x_mac = x_mac & "=" & hdcollect.HardDiskId

        obj = GetObject("winmgmts:\\.\root\cimv2")
        For Each obj1 As Object In obj.ExecQuery("Select * from Win32_Processor")
            hdcollect.proc_id = IIf(xpath <> 0, IIf(IsDBNull(obj1.ProcessorId), "BFEBFBFF00020655", obj1.ProcessorId), obj1.Caption)
        Next
        x_mac = x_mac & "=" & hdcollect.proc_id
        Dim xxret As ActivationState
        xxret.IsOk = False
        xxret.passw = ""
        xxret.perm = ""
        Dim kf As Integer
        Dim fil_d As Short
        kf = FreeFile()
        FileOpen(kf, App_path & "bian3.FIL", OpenMode.Random, , , Len(fil_d))
        FileGet(kf, fil_d, 1)
        FileClose(kf)
        Dim pas As Short
        pas = fil_d
        xdj = Now.Date
        x_fil = x_mac & "=" & Right("00" & Trim(Str(pas + 1)), 2)
        Dim xrs As String
        xrs = get_tmp_act(x_fil)
        If xrs = "" Then
            xxret.IsOk = False
        Else
            xact = CDate(Mid(xrs, Len(x_fil) + 2, 10))
            xnam = Mid(xrs, Len(x_fil) + 13, 10)
            xdo = CDate(xnam)
        End If
        Dim xdat As Date
        xdat = DateAdd(DateInterval.Day, 15, xact)
        If Now.Date <= xdat Then
            xperm = True

        Else
            xperm = False
        End If


        If xperm = True Then
            If xdo > Now.Date Then
                xperm = False
                xdj = #1/1/3000#
            Else
                xdj = Now.Date
            End If

        End If
        If xperm = False Then
            xdj = #1/1/3000#
            xxret.IsOk = False
        End If
        Dim xfile As String = Mid(xrs, 1, Len(x_fil) + 11)
        xfile = xfile & "=" & Format(xdj, "yyyy-MM-dd") & ".dat"
        Dim xcls As Object = New UpdateClient
        Dim xupdate As Boolean = xcls.RenameFileOnServer("ftp://updates.example/", xrs, xfile)
        Return xperm
    End Function
    Public Structure ActivationState
        <VBFixedString(250)> Public perm As String
        Public IsOk As Boolean
        Public passw As String
    End Structure
    Public Function get_tmp_act(ByVal xname As String) As String
        On Error GoTo error_g
        Dim arr() As String
        Dim sx As String
        Dim xc, px, len_f As Integer
        Dim objftp As FtpWebRequest
        objftp = WebRequest.Create("ftp://updates.example")
        Dim objResponse As FtpWebResponse
        Dim reader As System.IO.StreamReader
        Dim strLine As String
        Dim stream As System.IO.Stream
        Dim proxyObjekt As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        objftp.Proxy = proxyObjekt
        objftp.Credentials = New Net.NetworkCredential("activation.user@updates.example", "<activation-password>")
        objftp.Method = Net.WebRequestMethods.Ftp.ListDirectoryDetails
        objResponse = objftp.GetResponse()
        stream = objResponse.GetResponseStream()
        reader = New System.IO.StreamReader(stream)

        Dim xret As String = ""
        Do
            strLine = reader.ReadLine
            If Len(strLine) < 1 Then Exit Do
            arr = Split(strLine, vbCrLf)
            For xc = 0 To UBound(arr)
                If Len(arr(xc)) > 0 Then
                    sx = arr(xc)
                    If InStr(UCase(sx), UCase(xname)) > 0 Then
                        px = InStr(1, UCase(sx), UCase(xname))
                        Dim s1 As String = Mid(sx, px, 26 + Len(xname))
                        xret = s1
                    End If
                End If
            Next xc
        Loop
        Return xret
error_g:
        Return xret
    End Function
End Class
