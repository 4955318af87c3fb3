' Backs up the SQL Server database named in the saved connection settings, compresses the backup
' with WinRAR and uploads the archive to a cloud server, reporting progress through the log and
' two status files. back_cluod reads a selector from bian3.FIL to pick a datacon file, decodes its
' catalog, server and IP, and opens an sa connection with the password from xpass_net. It then
' shrinks the log file, reads the target folder from bian5.FIL, runs BACKUP to a .dat file,
' archives it with rar.exe and passes the archive to fast_upload. result.dat holds the current
' status message; back_clud.dat holds the final outcome.
Imports ADODB

Partial Module Module1


    ''' <summary>
    ''' Password placed in every sa connection string; sa_pass is called just before each Open that
    ''' reads it.
    ''' </summary>
    Public xpass_net As String


    Public Sub back_cluod()
        On Error GoTo back

        Dim backup_folder As xdist_s
        Dim f_bian As Short
        Dim xtx As ztype
        Dim xtex2 As New xresult_txt

        write_log("Start Cloud")
        Dim xpath As String = My.Application.Info.DirectoryPath
        ' Deleting the old outcome file first, with errors ignored if it is absent, keeps a stale
        ' result from an earlier run from being read as this run's result.
        On Error Resume Next
        Kill(xpath & "\back_clud.dat")
        On Error GoTo 0
        On Error GoTo save_error
        xtex2.xpath = "جاري رفع قاعدة البيانات"
        Dim fil As Integer = FreeFile()

        ' Random-mode file with one record of Len(xtex2); record 1 is overwritten, so the file
        ' only ever holds the latest message.
        FileOpen(fil, xpath & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(xtex2))
        FilePut(fil, xtex2, 1)
        FileClose(fil)
        write_log("Cloud  ===  1")

        Dim xcb As ADODB.Connection
        Dim xtxt As String
        Dim n_filename As String
        Dim Process1 As New Process
        Dim xrc As Recordset
        Dim program_files As String
        Dim buffer As New System.Text.StringBuilder(256)
        Dim backslash_position As Integer
        Dim local_archive As String
        Dim ipath As String
        Dim cr As String
        Dim stxt As String
        Dim catalog As String
        Dim server_name As String
        Dim instance_part, newIP As String


        Dim f1 As Integer = FreeFile()

        ' The Short n read here selects datacon(n+1).stk, so 0 opens datacon1.stk; Trim strips the
        ' leading space Str puts before positive numbers.
        FileOpen(f1, xpath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(f_bian))
        FileGet(f1, f_bian, 1)
        FileClose(f1)
        f1 = FreeFile()

        FileOpen(f1, xpath & "\datacon" & Trim(Str(f_bian + 1)) & ".stk", OpenMode.Random, , OpenShare.Default, Len(xtx))

        FileGet(f1, xtx, 1)
        FileClose(f1)
        catalog = decod_txt(Trim(xtx.xdata))
        server_name = decod_txt(Trim(xtx.xserver))
        newIP = decod_txt(Trim(xtx.xip))
        ' Only the instance part of the stored server name is kept and the host is replaced by the
        ' stored IP, so "PC\INST" with IP "ADDR" becomes "ADDR\INST", and a server without a
        ' backslash becomes just "ADDR".
        If InStr(1, Trim(server_name), "\") > 0 Then
            backslash_position = InStr(1, Trim(server_name), "\")
            instance_part = Mid(Trim(server_name), backslash_position, Len(Trim(server_name)) - backslash_position + 1)
        Else
            instance_part = ""
        End If
        server_name = Trim(newIP) & instance_part
        write_log("Cloud  ===  " & xtx.xdata)
        write_log("Cloud  ===  " & xtx.xserver)

        xcb = New Connection()

        xcb.CursorLocation = CursorLocationEnum.adUseClient
        ' A CommandTimeout of 0 makes ADO wait without limit, which the long backup and shrink
        ' commands need.
        xcb.CommandTimeout = 0
        server_name = Trim(server_name)
        sa_pass()
        ' A trailing "C" is removed in any case, so "ADDR\INSTc" becomes "ADDR\INST". An empty server_name
        ' throws here.
        cr = UCase(server_name.Substring(server_name.Length - 1, 1))
        If cr = "C" Then
            server_name = Mid(Trim(server_name), 1, Len(Trim(server_name)) - 1)
        Else
        End If
        xcb.Open("Provider=SQLOLEDB.1;Password=" & xpass_net & ";Persist Security Info=True;User ID=sa;Initial Catalog= " & Trim(catalog) & ";Data Source=" & Trim(server_name))
        xrc = New Recordset

        xrc.Open("select * from basic", xcb)

        Dim bb As String = Left(Trim(xrc.Fields("aname").Value), 20)
        xrc.Close()
        On Error GoTo 0
        xrc.Open("select * from sys.databases where name='" & Replace(Trim(catalog), "'", "''") & "'", xcb)

        Dim ndata As Integer = Trim(xrc.Fields("database_id").Value)
        xrc.Close()
        ' file_id 2 is the primary transaction log file, whose logical name is what SHRINKFILE
        ' needs.
        xrc.Open("select * from SYS.MASTER_FILES where database_id =" & ndata & " AND file_id =2", xcb)

        Dim ndatalog As String = Trim(xrc.Fields("Name").Value)

        xcb.Execute("use [" & Replace(Trim(catalog), "]", "]]") & "]")
        ' Simple recovery lets the log be truncated so the shrink to 1 MB can release space; the
        ' database stays in simple recovery afterwards.
        xcb.Execute("ALTER DATABASE [" & Replace(Trim(catalog), "]", "]]") & "] SET RECOVERY SIMPLE WITH NO_WAIT")
        xcb.Execute("DBCC SHRINKFILE([" & Replace(ndatalog, "]", "]]") & "] , 1)")
        xcb.Close()

        write_log("Cloud  ===  3")

        Dim f11 As Integer = FreeFile()

        FileOpen(f11, xpath & "\bian5.FIL", OpenMode.Random, , OpenShare.Default, Len(backup_folder))
        FileGet(f11, backup_folder, 1)
        FileClose(f11)

        ipath = Trim(backup_folder.xpath)

        write_log("Cloud  ===  4")
        ' With no folder set, the same message goes to both status files and the backup stops
        ' before touching the server again.
        If ipath = "" Then
            xtex2.xpath = "لم يتم تحديد مكان النسخ"
            Dim fil2 As Integer = FreeFile()
            FileOpen(fil2, xpath & "\back_clud.dat", OpenMode.Random, , OpenShare.Shared, Len(xtex2))
            FilePut(fil2, xtex2, 1)
            FileClose(fil2)

            write_log("Cloud  ===  5")
            xtex2.xpath = "لم يتم تحديد مكان النسخ"
            Dim fil1 As Integer = FreeFile()
            FileOpen(fil1, xpath & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(xtex2))
            FilePut(fil1, xtex2, 1)
            FileClose(fil1)

            write_log("فشل رفع قاعدة البيانات")
            Exit Sub
        End If

        ' This is the remote name. The local name local_archive has an extra "-" before the time, as in
        ' "DB-7-yy-MM-dd--3-05-PM.rar".
        n_filename = Trim(catalog) & "-" & Trim(Str(fcust)) & "-" & Format(Now.Date, "yy-MM-dd-") & TimeOfDay.ToString("h-mm-tt") & ".rar"

        ' Path of the raw backup, with a backslash added when missing: folder "D:\bk", catalog
        ' "DB", fcust 7 gives "D:\bk\DB-7.dat"; the same file is reused on every run.
        xtxt = IIf(Right(Trim(backup_folder.xpath), 1) <> "\", Trim(backup_folder.xpath) & "\", Trim(backup_folder.xpath)) & Trim(catalog) & "-" & Trim(Str(fcust)) & ".dat"

        local_archive = Trim(catalog) & "-" & Trim(Str(fcust)) & "-" & Format(Now.Date, "yy-MM-dd-") & "-" & TimeOfDay.ToString("h-mm-tt") & ".rar"
        write_log("Cloud  ===  6")

        stxt = xtxt


        xcb = New Connection()
        xcb.CursorLocation = CursorLocationEnum.adUseClient
        xcb.CommandTimeout = 0

        write_log("Cloud  ===  66")
        server_name = Trim(server_name)
        sa_pass()
        cr = UCase(server_name.Substring(server_name.Length - 1, 1))
        If cr = "C" Then
            server_name = Mid(Trim(server_name), 1, Len(Trim(server_name)) - 1)
        Else
        End If

        xcb.Open("Provider=SQLOLEDB.1;Password=" & xpass_net & ";Persist Security Info=True;User ID=sa;Initial Catalog= " & Trim(catalog) & ";Data Source=" & Trim(server_name))

        write_log("Cloud  ===  " & xtxt)
        On Error GoTo back

        ' Only the Edition column is used; it decides whether backup compression is requested.
        xrc.Open("select SERVERPROPERTY('MachineName')as 'Host Name',SERVERPROPERTY('ServerName') as 'Instance Name' ,SERVERPROPERTY('IsClustered') as 'Cluster' ,SERVERPROPERTY('Edition') as 'Edition',SERVERPROPERTY('ProductVersion') as 'version',SERVERPROPERTY('Productlevel') as 'Service Pack',SERVERPROPERTY('LicenseType') as 'LicenseType' ,SERVERPROPERTY('NumLicenses') as 'NumLicenses'", xcb)

        Dim vers As String
        vers = xrc.Fields("Edition").Value
        xrc.Close()

        If InStr(1, vers, "Enterprise Edition") <> 0 Then

            write_log("Cloud  clud  === 55  " & vers)
            ' INIT overwrites any backup sets already in the .dat file, so it holds only this
            ' backup.
            xcb.Execute("BACKUP Database [" & Replace(Trim(catalog), "]", "]]") & "] to DISK = '" & Replace(xtxt, "'", "''") & "' with INIT, COMPRESSION ")
        Else
            write_log("Cloud  clud  === 66  " & vers)
            xcb.Execute("BACKUP Database [" & Replace(Trim(catalog), "]", "]]") & "] to DISK = '" & Replace(xtxt, "'", "''") & "' with INIT ")
        End If
        On Error GoTo 0

        xcb.Close()
        write_log("Cloud  ===  67")

        buffer = New System.Text.StringBuilder(256)
        buffer = New System.Text.StringBuilder(256)
        Dim nround As Integer

        ' The short 8.3 form of the folder avoids spaces in the rar command line; the archive name
        ' is appended to it afterwards.
        GetShortPathName(IIf(Right(Trim(backup_folder.xpath), 1) <> "\", Trim(backup_folder.xpath) & "\", Trim(backup_folder.xpath)), buffer, buffer.Capacity)

        Dim xbuf As String = buffer.ToString()
        xbuf = xbuf & local_archive

        write_log("Cloud  ===  68")
        program_files = Environ("ProgramFiles")
        ' If rar.exe is not under the ProgramFiles folder, the fixed path "C:\Program Files" is
        ' used instead, with no further check.
        Dim xdir As String = Dir(program_files & "\winrar\rar.exe", FileAttribute.Normal)
        If xdir = "" Then
            program_files = "C:\Program Files"
        End If

        ' A trailing backslash is ensured so "winrar\rar.exe" can be appended directly.
        program_files = IIf(Right(program_files, 1) = "\", program_files, program_files & "\")
        write_log("Cloud  ===  " & program_files)
        buffer = New System.Text.StringBuilder(256)

        GetShortPathName(program_files, buffer, buffer.Capacity)
        ipath = buffer.ToString()
        GetShortPathName(stxt, buffer, buffer.Capacity)
        xtxt = buffer.ToString()
        ' "a -ep" stores the backup without its folder path; Wait = True blocks until rar exits,
        ' so the archive is complete before the upload starts.
        nround = Shell(ipath & "winrar\rar.exe a -ep """ & xbuf & """ """ & xtxt & """", AppWinStyle.Hide, True)
        write_log("Cloud  ===  7")
        Dim upld As String

        ' The local archive is uploaded under n_filename, the name without the extra "-", to the
        ' server in My.Settings.cloud_back_Server.
        upld = New tmkfun.Class1().fast_upload(My.Settings.cloud_back_Server, xbuf, Trim(n_filename), "<ftp-user>", "<ftp-password>")

        write_log("Cloud  ===  8")
        ' Only a successful upload updates both files; otherwise result.dat keeps the in-progress
        ' message and back_clud.dat stays absent.
        If upld Then

            xtex2.xpath = "تم رفع قاعدة البيانات"
            Dim fil1 As Integer = FreeFile()
            FileOpen(fil1, xpath & "\result.dat", OpenMode.Random, , OpenShare.Shared, Len(xtex2))
            FilePut(fil1, xtex2, 1)
            FileClose(fil1)
            write_log("تم رفع قاعدة البيانات")
            xtex2.xpath = "تم"
            Dim fil2 As Integer = FreeFile()
            FileOpen(fil2, xpath & "\back_clud.dat", OpenMode.Random, , OpenShare.Shared, Len(xtex2))
            FilePut(fil2, xtex2, 1)
            FileClose(fil2)

            write_log("End Cloud")
            write_log("Cloud  ===  9")
        End If
        Exit Sub
' The error text is stored as the outcome, and control falls through into back so it is logged as
' well.
save_error:
        xtex2.xpath = Err.Description
        Dim fil3 As Integer = FreeFile()
        FileOpen(fil3, xpath & "\back_clud.dat", OpenMode.Random, , OpenShare.Shared, Len(xtex2))
        FilePut(fil3, xtex2, 1)
        FileClose(fil3)
back:
        write_log("cloud ===== " & Err.Description)
    End Sub


End Module
