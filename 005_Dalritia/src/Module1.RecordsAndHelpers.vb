Imports System.IO
Imports System.Net

Partial Module Module1
    Public xExt_file As String, xatt_vidio As Integer

    ''' <summary>
    ''' Records of the files the suite's programs share, read and written with FileGet/FilePut. The
    ''' fixed lengths and the field order are the files' layouts.
    ''' </summary>
    ' A status text: result.dat, active.dat, act_.dat, back_clud.dat, send_us.dat, rpt_.dat.
    Structure xresult_txt
        <VBFixedString(250)> Dim xpath As String
    End Structure
    ' bian5.FIL: the backup folder.
    Structure xdist_s
        <VBFixedString(250)> Dim xpath As String
    End Structure
    ' The backup folder in the layout of the 2008 programs.
    Structure xdist_S_2008
        <VBFixedString(250)> Dim xpath As String
    End Structure
    ' datacon{N}.stk: the catalog, the server (PC\INSTANCE) and its address, each stored encoded.
    Structure ztype
        <VBFixedString(100)> Dim xdata As String
        <VBFixedString(100)> Dim xserver As String
        <VBFixedString(100)> Dim xip As String
    End Structure
    ' chk_upt.dat and down_u.dat: a message.
    Structure ymsg
        <VBFixedString(250)> Dim mss As String
    End Structure
    ' PROGRAM-ver.txt: the installed version's date as text.
    Structure ver_no
        <VBFixedString(50)> Dim xver As String
    End Structure
    ' Update{N}.TAM: the installed update's date.
    Structure my_date
        Dim xd As Date
    End Structure
    ' The release of an outside program that the suite starts: its name and date.
    Structure OuterProcRelease
        <VBFixedString(250)> Dim xname As String
        Dim xd As Date
    End Structure

    ''' <summary>Adds a dated line to the day's file in the logs folder beside the program.</summary>
    Sub write_log(ByVal xtext As String)
        Dim xdir As String = Path.Combine(My.Application.Info.DirectoryPath, "logs")
        Directory.CreateDirectory(xdir)
        File.AppendAllText(Path.Combine(xdir, "log_" & Format(Now, "yyyy-MM-dd") & ".txt"), Now & " " & xtext & vbCrLf)
    End Sub

    ''' <summary>datacon fields are stored encoded the way dcode_2 reads them.</summary>
    Function decod_txt(ByVal txt As String) As String
        Return dcode_2(txt)
    End Function

    ''' <summary>dcode_2's inverse: the offset's character, then each character moved up by it.</summary>
    Function encod_txt(ByVal txt As String) As String
        Const xoffset As Integer = 3
        Dim i As Integer
        Dim etext As String = Chr(xoffset)
        For i = 1 To Len(txt)
            etext = etext & Chr(Asc(Mid(txt, i, 1)) + xoffset)
        Next
        Return etext
    End Function

    ''' <summary>The SQL Server's sa password, which the connection strings take from xpass_net.</summary>
    Sub sa_pass()
        xpass_net = My.Settings.sa_password
    End Sub

    ''' <summary>Whether the update server answers at its host and port.</summary>
    Function internetstatus() As Boolean
        Try
            Dim xuri As New Uri(Upd_Server)
            Using xcl As New Sockets.TcpClient(xuri.Host, xuri.Port)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tells the suite's server what this customer's program does: a text file named
    ''' TYPE-CUSTOMER-PROGRAM-yy-MM-dd-h-mm-tt.txt, holding this machine's name and the time, uploaded
    ''' to tmk_server/EMP_tasks.
    ''' </summary>
    Sub send_upd_data(ByVal xtype As String)
        Dim xname As String = xtype & "-" & Trim(Str(fcust)) & "-" & Trim(Str(fprg)) & "-" & Format(Now.Date, "yy-MM-dd-") & TimeOfDay.ToString("h-mm-tt") & ".txt"
        Dim xfile As String = Path.Combine(My.Application.Info.DirectoryPath, xname)
        File.WriteAllText(xfile, Dns.GetHostName & " " & Now)
        Dim ftp_client As New tmkfun.Class1
        ftp_client.fast_upload(tmk_server & "/EMP_tasks/", xfile, xname, tmk_user, tmk_pass)
        File.Delete(xfile)
    End Sub

    ''' <summary>
    ''' Backs the database (datacon) up before an update into the backup folder (bian5.FIL), as
    ''' CATALOG-ما-قبل-التحديث-yy-MM-dd-h-mm-tt.dat: clean_hd keeps names holding ما-قبل.
    ''' </summary>
    Sub data_back()
        Dim xnum As Short, xd5 As ztype, xms As xdist_s
        Dim ff As Integer = FreeFile()
        FileOpen(ff, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(xnum))
        FileGet(ff, xnum, 1)
        FileClose(ff)
        ff = FreeFile()
        FileOpen(ff, My.Application.Info.DirectoryPath & "\datacon" & Trim(Str(xnum + 1)) & ".stk", OpenMode.Random, , , Len(xd5))
        FileGet(ff, xd5, 1)
        FileClose(ff)
        ff = FreeFile()
        FileOpen(ff, My.Application.Info.DirectoryPath & "\bian5.FIL", OpenMode.Random, , , Len(xms))
        FileGet(ff, xms, 1)
        FileClose(ff)
        Dim catalog As String = Trim(decod_txt(Trim(xd5.xdata)))
        Dim server_name As String = Trim(decod_txt(Trim(xd5.xserver)))
        ' The server is the stored address with the name's instance part, less a trailing "C", as
        ' the other routines make it.
        server_name = Trim(decod_txt(Trim(xd5.xip))) & If(InStr(server_name, "\") > 0, Mid(server_name, InStr(server_name, "\")), "")
        If UCase(Microsoft.VisualBasic.Right(server_name, 1)) = "C" Then server_name = Mid(server_name, 1, Len(server_name) - 1)
        Dim xbak As String = IIf(Microsoft.VisualBasic.Right(Trim(xms.xpath), 1) <> "\", Trim(xms.xpath) & "\", Trim(xms.xpath)) & catalog & "-ما-قبل-التحديث-" & Format(Now.Date, "yy-MM-dd-") & TimeOfDay.ToString("h-mm-tt") & ".dat"
        sa_pass()
        Dim xcn As New ADODB.Connection
        xcn.CommandTimeout = 0
        xcn.Open("Provider=SQLOLEDB.1;Password=" & xpass_net & ";Persist Security Info=True;User ID=sa;Initial Catalog= " & catalog & ";Data Source=" & server_name)
        Dim xcmd As New ADODB.Command
        xcmd.ActiveConnection = xcn
        xcmd.CommandText = "BACKUP Database ? to DISK = ?"
        xcmd.Execute(, New Object() {catalog, xbak})
        xcn.Close()
        write_log("data back --- " & xbak)
    End Sub

    ''' <summary>
    ''' This machine's activation files for program prg on the activation server: the .sec names in
    ''' the listing of the folder xserver that hold one of this machine's MAC addresses (GetMACAll), a
    ''' licence check. A server that can't be reached or refuses gives none.
    ''' </summary>
    Function sec_files(ByVal xserver As String, ByVal xuser As String, ByVal xpass As String, ByVal prg As Integer) As List(Of String)
        Dim xfiles As New List(Of String)
        Try
            GetMACAll()
            Dim xreq As FtpWebRequest = WebRequest.Create(xserver)
            xreq.Credentials = New NetworkCredential(xuser, xpass)
            xreq.Method = WebRequestMethods.Ftp.ListDirectory
            Using xresp As WebResponse = xreq.GetResponse(), xrd As New StreamReader(xresp.GetResponseStream())
                Dim xname As String = xrd.ReadLine()
                Do While Len(xname) > 0
                    If UCase(xname).EndsWith(".SEC") AndAlso mac_arr.Any(Function(m) m <> "" AndAlso InStr(xname, m) > 0) Then xfiles.Add(xname)
                    xname = xrd.ReadLine()
                Loop
            End Using
        Catch ex As Exception
            write_log("sec --- " & xserver & ": " & ex.Message)
        End Try
        write_log("sec --- " & xserver & ": " & xfiles.Count & " activation file(s)")
        Return xfiles
    End Function

    ''' <summary>Whether the activation server holds this machine's activation file (sec_files).</summary>
    Function chk_sec(ByVal yt As String, ByVal path As String, ByVal prg As Integer, ByVal xuser As String, ByVal xpass As String, ByVal xtyp As String, ByVal xserver As String, ByVal xext As String) As Boolean
        Return sec_files(xserver, xuser, xpass, prg).Count > 0
    End Function

    ''' <summary>Downloads this machine's activation files (sec_files) into path; False when there is none.</summary>
    Function get_sec(ByVal yt As String, ByVal path As String, ByVal prg As Integer, ByVal xuser As String, ByVal xpass As String, ByVal xtyp As String, ByVal xserver As String) As Boolean
        Dim xfiles As List(Of String) = sec_files(xserver, xuser, xpass, prg)
        Dim xcls As New tmkfun.Class1
        For Each xname As String In xfiles
            If Not xcls.down_file(xserver, xname, path, xuser, xpass) Then Return False
        Next
        Return xfiles.Count > 0
    End Function

    ''' <summary>Finds this machine's activation file (sec_files), its name into xser.</summary>
    Function find_sec(ByRef xser As String, ByVal path As String, ByVal prg As Integer, ByVal xuser As String, ByVal xpass As String, ByVal xserver As String) As Boolean
        Dim xfiles As List(Of String) = sec_files(xserver, xuser, xpass, prg)
        If xfiles.Count > 0 Then xser = xfiles(0)
        Return xfiles.Count > 0
    End Function

    ''' <summary>This machine's network adapters' MAC addresses, one an adapter into mac_arr; returns them joined by ",".</summary>
    Function GetMACAll() As String
        Dim xnics() As NetworkInformation.NetworkInterface = NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        ReDim mac_arr(xnics.Length - 1)
        For i As Integer = 0 To xnics.Length - 1
            mac_arr(i) = xnics(i).GetPhysicalAddress().ToString()
        Next
        Return String.Join(",", mac_arr)
    End Function

    ''' <summary>Deletes every *.ext file in the folder path (ending in "\") but the one named xkeep.</summary>
    Sub delete_all_file(ByVal path As String, ByVal ext As String, ByVal xkeep As String)
        Dim xnames As New List(Of String)
        Dim xname As String = Dir(path & "*." & ext)
        Do While xname <> ""
            xnames.Add(xname)
            xname = Dir()
        Loop
        For Each xname In xnames
            If xname <> xkeep Then Kill(path & xname)
        Next
    End Sub

    ''' <summary>The size in bytes of xfile in xserver's folder; 0 when the server does not tell it.</summary>
    Function get_ftp_file_size(ByVal xserver As String, ByVal xfile As String, ByVal xuser As String, ByVal xpass As String) As Long
        Try
            Dim xreq As FtpWebRequest = WebRequest.Create(xserver & "/" & xfile)
            xreq.Credentials = New NetworkCredential(xuser, xpass)
            ' The file's listing line (Unix form: rights, links, owner, group, size, date, name): Mono
            ' asks SIZE in ASCII mode, which servers refuse.
            xreq.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            Using xresp As WebResponse = xreq.GetResponse(), xrd As New StreamReader(xresp.GetResponseStream())
                Return CLng(xrd.ReadLine().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)(4))
            End Using
        Catch ex As Exception
            write_log("file size --- " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>The free bytes of the drive that holds the path xdrv.</summary>
    Function get_free_space(ByVal xdrv As String) As Single
        Return New DriveInfo(Path.GetPathRoot(Path.GetFullPath(xdrv))).AvailableFreeSpace
    End Function

    ''' <summary>The type of the drive s_drv as Windows numbers it (5: CD-ROM).</summary>
    Function drvtyp(ByVal s_drv As String) As Integer
        Return New DriveInfo(s_drv).DriveType
    End Function

    ''' <summary>Extracts the archive xarchive into the folder xdest with WinRAR's rar.exe, looked for as the other routines do.</summary>
    Sub UnRar(ByVal xdest As String, ByVal xarchive As String)
        Dim program_files As String = Environ("ProgramFiles")
        If Dir(program_files & "\winrar\rar.exe", FileAttribute.Normal) = "" Then program_files = "C:\Program Files"
        Shell(program_files & "\winrar\rar.exe x -y """ & xarchive & """ """ & xdest & """", AppWinStyle.Hide, True)
    End Sub

    ''' <summary>This machine's public address, as the service that the pub_ip_service setting names tells it.</summary>
    Function get_pub_ip() As String
        Using xwc As New WebClient
            Return Trim(xwc.DownloadString(My.Settings.pub_ip_service))
        End Using
    End Function

    ''' <summary>Renames xold in xserver's folder to xnew; "True" when the server renamed it.</summary>
    Function RenameFileOnServer(ByVal xserver As String, ByVal xold As String, ByVal xnew As String, ByVal xuser As String, ByVal xpass As String) As String
        Try
            Dim xreq As FtpWebRequest = WebRequest.Create(xserver & "/" & xold)
            xreq.Credentials = New NetworkCredential(xuser, xpass)
            xreq.Method = WebRequestMethods.Ftp.Rename
            xreq.RenameTo = xnew
            Using xresp As FtpWebResponse = xreq.GetResponse()
                Return CStr(xresp.StatusCode = FtpStatusCode.FileActionOK)
            End Using
        Catch ex As Exception
            write_log("rename --- " & ex.Message)
            Return "False"
        End Try
    End Function

End Module
