' Copies every row of the SQL Server table sale_rec into a newly recreated sales_tbl in a local
' Access file, copies that file into a TMP folder under a configured backup path, packs it with
' WinRAR and uploads the archive through tmkfun.Class1. The database catalog, server and address
' come from random-access record files beside the executable, and they are read before the SQL
' Server connection is opened. clean_hd uses the same backup path record to delete files older
' than 30 days from the backup folder and its Update and Daily Backup subfolders. The structures
' are fixed-length record layouts, and dcode_2 reverses a per-character shift keyed by the first
' character.
Imports System.IO
Imports System.Text
Imports System.Data.OleDb


Partial Module Module1


    ''' <summary>
    ''' Fixed-length layouts of six 50-character strings, with cpu_data3 adding two date strings;
    ''' VBFixedString keeps the record length constant, which random-access FileGet and FilePut
    ''' depend on.
    ''' </summary>
    Structure cpu_data2
        <VBFixedString(50)> Dim proc_id As String
        <VBFixedString(50)> Dim hd_id As String
        <VBFixedString(50)> Dim mac_add As String
        <VBFixedString(50)> Dim cust_name As String
        <VBFixedString(50)> Dim cust_tel As String
        <VBFixedString(50)> Dim cust_add As String
    End Structure
    Structure cpu_data3
        <VBFixedString(50)> Dim proc_id As String
        <VBFixedString(50)> Dim hd_id As String
        <VBFixedString(50)> Dim mac_add As String
        <VBFixedString(50)> Dim cust_name As String
        <VBFixedString(50)> Dim cust_tel As String
        <VBFixedString(50)> Dim cust_add As String
        <VBFixedString(50)> Dim date1 As String
        <VBFixedString(50)> Dim date2 As String

    End Structure

    ''' <summary>
    ''' Runs the whole export in order: recreate the local table, read config records, copy rows
    ''' from SQL Server, copy the file to TMP, compress, then upload. Any exception in the Try block
    ''' ends the export and its description goes to the log.
    ''' </summary>
    Sub sale_table()
        write_log("sale_table Strat")

        Dim dist1 As xdist_s
        Dim ztip1 As ztype

        Dim filenum As Integer
        Dim comp_rec As Short
        Dim MFILE1 As String

        Try
            '============================================================

            Dim public_address As String
            ' The public IP becomes part of the archive name, so dots become dashes and CR/LF are
            ' removed to leave a usable file-name fragment.
            public_address = get_pub_ip()
            public_address = Replace(public_address, ".", "-")
            public_address = Replace(public_address, vbCr, "")
            public_address = Replace(public_address, vbLf, "")

            Dim xyy As Integer
            For xyy = 1 To Len(Trim(public_address))
            Next xyy

            Dim pth1 As String = My.Application.Info.DirectoryPath
            Dim MFILE3 As String = My.Application.Info.DirectoryPath & "\sal_.mdb"

            ' The Access file is only created when missing. A creation failure is swallowed, and
            ' the Dir check further down then ends the routine before any upload.
            If File.Exists(MFILE3) Then
            Else
                Dim cat As ADOX.Catalog
                Try
                    cat = New ADOX.Catalog()
                    cat.Create("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & MFILE3 & ";")
                Catch ex As Exception
                End Try
            End If


            Dim con As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & MFILE3 & ";"
            Dim tableName As String = "sales_tbl"

            ' Create the DROP TABLE command.
            Dim sqlDrop As String = "DROP TABLE " & tableName

            ' The table is dropped first so each run starts from an empty sales_tbl. On a
            ' brand-new file the drop fails and only shows the error box, then the run continues.
            ' MsgBox blocks, so the export waits until the box is dismissed.
            Using connection As New OleDbConnection(con)
                Try
                    ' Open the connection.
                    connection.Open()

                    ' Create the command.
                    Dim command As OleDbCommand = New OleDbCommand(sqlDrop, connection)

                    ' Execute the command.
                    command.ExecuteNonQuery()

                    ' Display a message indicating success.
                    MsgBox("Table '" & tableName & "' deleted successfully.")

                Catch ex As Exception
                    ' Display an error message.
                    MsgBox("Error: " & ex.Message)
                End Try
            End Using
            ' Create the CREATE TABLE command.
            Dim sqlCreate As String = "CREATE TABLE sales_tbl (" & "ID AUTOINCREMENT PRIMARY KEY," & "val1 TEXT(50)," & "val3 TEXT(150)," & "val6 TEXT(100)," & "val4 TEXT(100)," & "val5 TEXT(100)," &
                                  "date_ datetime," & "time_ datetime)"
            ' The copy loop assigns by column name, so every column of sale_rec must exist here
            ' under the same name or Fields(name) throws and the export stops.
            Using connection As New OleDbConnection(con)
                Try
                    ' Open the connection.
                    connection.Open()

                    ' Create the command.
                    Dim command As OleDbCommand = New OleDbCommand(sqlCreate, connection)

                    ' Execute the command.
                    command.ExecuteNonQuery()

                    ' Display a message indicating success.
                    Console.WriteLine("Table 'Customers' created successfully.")


                Catch ex As Exception
                    ' Display an error message.
                    MsgBox("Error: " & ex.Message)
                End Try
            End Using

            ' ==========================================================
            filenum = FreeFile()
            ' bian3.FIL holds one Short at record 1 (record length 2 bytes). Its value plus one
            ' selects the datacon file: 0 gives datacon1.stk. Trim removes the leading space Str
            ' adds to non-negative numbers.
            FileOpen(filenum, My.Application.Info.DirectoryPath & "\bian3.FIL", OpenMode.Random, , OpenShare.Shared, Len(comp_rec))
            FileGet(filenum, comp_rec, 1)
            FileClose(filenum)
            write_log("2")

            filenum = FreeFile()
            FileOpen(filenum, My.Application.Info.DirectoryPath & "\datacon" & Trim(Str(comp_rec + 1)) & ".stk", OpenMode.Random, , , Len(ztip1))
            FileGet(filenum, ztip1, 1)
            FileClose(filenum)

            ' =============================Copy SALE RECORD FILE

            Dim catalog As String
            ' The catalog, server and address are stored encoded in the .stk record and go through
            ' decod_txt before use.
            catalog = decod_txt(Trim(ztip1.xdata))
            Dim server_name As String
            server_name = decod_txt(Trim(ztip1.xserver))
            '=======================
            Dim server_address As String = decod_txt(Trim(ztip1.xip))
            Dim instance_part As String
            Dim backslash_position As Integer
            ' Keeps any named-instance suffix from the stored server name but replaces the host
            ' with the stored address. For "HOST\SQLEXPRESS" (length 15, backslash at 5),
            ' Mid(...,5,11) gives "\SQLEXPRESS", so address "srv1" yields "srv1\SQLEXPRESS".
            If InStr(1, Trim(server_name), "\") > 0 Then
                backslash_position = (InStr(1, Trim(server_name), "\"))
                instance_part = Mid(Trim(server_name), backslash_position, Len(Trim(server_name)) - backslash_position + 1)
            Else
                instance_part = ""
            End If
            server_name = Trim(server_address) & instance_part


            Dim con1 As New ADODB.Connection
            ' A client-side cursor plus CommandTimeout 0 lets the full sale_rec read run with no
            ' time limit.
            con1.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            con1.CommandTimeout = 0
            write_log(" table 1")

            server_name = Trim(server_name)

            ' Called before the connection string below reads xpass_net.
            sa_pass()

            ' A trailing "C" or "c" is stripped, so "srv1\SQLC" becomes "srv1\SQL". An empty name
            ' makes Substring throw, which ends the export through the Catch.
            If UCase(server_name.Substring(server_name.Length - 1, 1)) = "C" Then
                server_name = Mid(Trim(server_name), 1, Len(Trim(server_name)) - 1)
            Else
            End If

            write_log(" table 2")

            con1.Open("Provider=SQLOLEDB.1;Password=" & xpass_net & ";Persist Security Info=True;User ID=sa;Initial Catalog= " & Trim(catalog) & ";Data Source=" & Trim(server_name))

            write_log("table rec 1")
            Dim Cn As New ADODB.Connection

            Dim Rs As New ADODB.Recordset
            ' Without the Access file there is nothing to fill or upload, so the routine returns
            ' here.
            If Dir(MFILE3) = "" Then
                Exit Sub
            End If
            '------------------------------------------------

            Cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Cn.Open("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & MFILE3 & ";")
            Dim sl_Rs_ As New ADODB.Recordset
            Dim tstock2comp As New ADODB.Recordset
            Dim MrecT As New ADODB.Recordset
            ' Each source row adds one destination row, and values are copied field by field by
            ' name. ID is AUTOINCREMENT in the local table, so it is renumbered there.
            sl_Rs_.Open("select * from sale_rec", con1, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
            tstock2comp.Open("select * from sales_tbl", Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Dim field_index As Integer
            While Not sl_Rs_.EOF
                tstock2comp.AddNew()
                For field_index = 0 To sl_Rs_.Fields.Count - 1
                    Dim xfld As ADODB.Field
                    xfld = sl_Rs_.Fields(field_index)
                    tstock2comp.Fields(xfld.Name).Value = xfld.Value
                Next
                tstock2comp.Update()
                sl_Rs_.MoveNext()
            End While

            sl_Rs_.Close()
            tstock2comp.Close()

            write_log("1")
            ' =============================================================================================
            FileOpen(filenum, My.Application.Info.DirectoryPath & "\bian5.FIL", OpenMode.Random, , , Len(dist1))
            FileGet(filenum, dist1, 1)
            FileClose(filenum)

            Dim new_file As String = Trim(dist1.xpath)
            Dim new_file_tmp As String
            write_log("3333")
            ' A backslash is added only when xpath lacks one, so "D:\bk" and "D:\bk\" both give
            ' "D:\bk\TMP".
            new_file_tmp = IIf(Right(Trim(dist1.xpath), 1) <> "\", Trim(dist1.xpath) & "\", Trim(dist1.xpath)) & Trim("TMP")

            If Not Directory.Exists(new_file_tmp) Then
                System.IO.Directory.CreateDirectory(new_file_tmp)
            End If
            Dim save_file_name As String
            Dim save_fil_2 As String
            ' The names follow catalog-customer-IP. For catalog "Shop", fcust 7 and address
            ' fragment "1-2-3-4", the files are "Shop-7-1-2-3-4.mdb" and "Shop-7-1-2-3-4.rar".
            save_fil_2 = Trim(catalog) & "-" & Trim(Str(fcust)) & "-" & Trim(public_address) & ".mdb"
            new_file = IIf(Right(Trim(dist1.xpath), 1) <> "\", Trim(dist1.xpath) & "\", Trim(dist1.xpath)) & "TMP\" & Trim(catalog) & "-" & Trim(Str(fcust)) & "-" & Trim(public_address) & ".mdb"
            write_log("2")
            FileCopy(MFILE3, new_file)
            save_file_name = Trim(catalog) & "-" & Trim(Str(fcust)) & "-" & Trim(public_address) & ".rar"
            save_fil_2 = Trim(catalog) & "-" & Trim(Str(fcust)) & "-" & Trim(public_address) & ".rar"

            write_log("7")
            write_log(save_fil_2)
            '=====================================================================================================
            ' rar section
            MFILE1 = new_file

            server_name = Trim(server_name)
            write_log("3")
            Dim p As StringBuilder
            Dim proc As Process
            p = New StringBuilder(256)

            proc = New Process()


            Dim in_path1 As String
            Dim ShP_1 As String

            Dim program_files As String


            p = New StringBuilder(256)
            in_path1 = IIf(Right(Trim(dist1.xpath), 1) <> "\", Trim(dist1.xpath) & "\TMP\", Trim(dist1.xpath) & "TMP\")
            ' GetShortPathName only works on existing paths, so the TMP folder is shortened and
            ' the archive name, which does not exist yet, is appended afterwards. The 8.3 form
            ' keeps spaces out of the shell command.
            GetShortPathName(in_path1, p, p.Capacity)
            ShP_1 = p.ToString
            ShP_1 = ShP_1 & save_fil_2

            ' rar.exe is looked for under Program Files\winrar, and the trailing backslash is
            ' normalised before the path is shortened.
            program_files = Environ("ProgramFiles")
            program_files = IIf(Right(program_files, 1) = "\", program_files, program_files & "\")

            p = New StringBuilder(256)
            GetShortPathName(program_files, p, p.Capacity)
            Dim short_program_files As String = p.ToString

            Dim in_path2 As String
            ' The copied .mdb exists after FileCopy, so its short path can be taken. The same
            ' 256-character buffer is reused.
            GetShortPathName(new_file, p, p.Capacity)
            in_path2 = p.ToString

            Dim rt As Integer
            ' The "a -ep" options add the .mdb to the archive without its folder path. Wait=True
            ' blocks until rar finishes, so the upload below sees a complete archive.
            rt = Shell(short_program_files & "winrar\rar.exe a -ep """ & ShP_1 & """ """ & in_path2 & """", AppWinStyle.Hide, True)
            write_log("4")

            '======================================================================================
            Dim ftp_client As New tmkfun.Class1
            write_log("10")
            Dim xcheck As String
            ' The archive at ShP_1 is sent under its long name using the module-level cloud
            ' settings. The returned text is only logged, not checked.
            xcheck = ftp_client.fast_upload(cloud_Server, ShP_1, Trim(save_file_name), cloud_User, cloud_Pass)

            write_log("11")
            write_log(xcheck)
        Catch ex As Exception
            write_log(Err.Description)
            GoTo Err1
        End Try
        Return
Err1:

        write_log(Err.Description)

    End Sub
    ''' <summary>
    ''' Cloud connection settings read by sale_table; they must be assigned before it runs.
    ''' </summary>
    Public cloud_User As String
    Public cloud_Pass As String
    Public cloud_Server As String

    Structure back_d

        Dim xdate As Date
    End Structure
    ''' <summary>
    ''' Deletes backups whose last-write date falls before a cutoff 30 days before today. Both dates
    ''' are compared without time, so a file last written exactly 30 days ago is kept and one
    ''' written 31 days ago is deleted.
    ''' </summary>
    Sub clean_hd()
        Dim dist1 As xdist_s

        Dim cutoff_date As Date
        cutoff_date = DateAdd(DateInterval.Day, -30, Now.Date)
        Dim filenum As Integer
        filenum = FreeFile()
        FileOpen(filenum, My.Application.Info.DirectoryPath & "\bian5.FIL", OpenMode.Random, , , Len(dist1))
        FileGet(filenum, dist1, 1)
        FileClose(filenum)
        Dim backup_folder As String
        backup_folder = Trim(dist1.xpath)
        Dim src As Object
        src = backup_folder
        Dim FsO As IO.DirectoryInfo
        ' The top-level folder is scanned for every file type and must exist, or GetFiles throws
        ' to the caller.
        FsO = New DirectoryInfo(src)
        Dim FsOFiles() As IO.FileInfo
        FsOFiles = FsO.GetFiles

        Dim FsOFile As FileInfo

        For Each FsOFile In FsOFiles
            Dim last_write_date As Date = System.IO.File.GetLastWriteTime(src & "\" & FsOFile.Name).Date

            ' Files whose name contains this marker are never deleted from the top folder; InStr
            ' returns 0 when the marker is absent.
            If InStr(FsOFile.Name, "ما-قبل") = 0 Then
                If last_write_date < cutoff_date Then
                    System.IO.File.Delete(src & "\" & FsOFile.Name)
                End If
            End If
        Next
        ' A missing update or Daily Backup folder has nothing to prune.
        src = backup_folder & "\" & "Update"
        FsO = New DirectoryInfo(src)
        ' Only .rar files are pruned in Update.
        FsOFiles = If(FsO.Exists, FsO.GetFiles("*.rar"), {})

        For Each FsOFile In FsOFiles
            Dim last_write_date As Date = System.IO.File.GetLastWriteTime(src & "\" & FsOFile.Name).Date
            If last_write_date < cutoff_date Then
                System.IO.File.Delete(src & "\" & FsOFile.Name)
            End If
        Next
        src = backup_folder & "\" & "Daily Backup"
        FsO = New DirectoryInfo(src)
        ' Only .dat files are pruned in Daily Backup, with the same 30-day cutoff.
        FsOFiles = If(FsO.Exists, FsO.GetFiles("*.dat"), {})

        For Each FsOFile In FsOFiles
            Dim last_write_date As Date
            last_write_date = System.IO.File.GetLastWriteTime(src & "\" & FsOFile.Name).Date
            If last_write_date < cutoff_date Then
                System.IO.File.Delete(src & "\" & FsOFile.Name)
            End If
        Next
    End Sub


    ''' <summary>
    ''' A fixed-length record layout; the 250-character strings and numeric fields set its byte
    ''' length, so changing order or sizes changes how stored records read back.
    ''' </summary>
    Structure C_data
        <VBFixedString(250)> Dim mac As String
        <VBFixedString(250)> Dim hd As String
        <VBFixedString(250)> Dim cpu As String
        Dim prg As Double
        Dim cust As Double
        Dim ph As Double
        <VBFixedString(250)> Dim cname As String
        <VBFixedString(250)> Dim coname As String
        Dim svr_cln As Int16
        Dim pc_no As Int16
    End Structure
    ''' <summary>
    ''' The character code of the first character is the shift, and each later character is lowered
    ''' by it: with shift 3, "D" (68) becomes "A" (65). The loop length uses the trimmed text, so
    ''' trailing spaces are skipped. Empty input, or a shift that makes Chr fail, returns "error".
    ''' </summary>
    Function dcode_2(ByVal txt As String)

        Dim i As Integer
        Dim Ctext As String, dtext As String
        On Error GoTo ERR1
        Ctext = Asc(Mid(txt, 1, 1))
        For i = 2 To Len(Trim(txt))
            dtext = dtext & Chr(Asc(Mid(txt, i, 1)) - Ctext)
        Next
        dcode_2 = dtext
        Exit Function
ERR1:
        dcode_2 = "error"
    End Function
    ''' <summary>
    ''' A fixed-length record layout whose field order and VBFixedString sizes fix each field's byte
    ''' offset in the record, so reordering or resizing any field shifts every field after it.
    ''' </summary>
    Structure Nrec_
        Dim q_date As Date
        Dim stp_o As Byte
        Dim stp_d As Date
        <VBFixedString(50)> Dim data_c As String
        Dim pay_1 As Double
        Dim pay_2 As Double
        <VBFixedString(500)> Dim net_name As String
        Dim admin As Double
        <VBFixedString(250)> Dim tel As String
        <VBFixedString(500)> Dim cpu_m As String
        <VBFixedString(500)> Dim hd_m As String
        <VBFixedString(300)> Dim model As String
        <VBFixedString(250)> Dim bios As String
        <VBFixedString(100)> Dim bios_d As String
        <VBFixedString(100)> Dim max_sp As String
        Dim host As Byte
        Dim host_d As Date
        <VBFixedString(10)> Dim comp_c As String
        <VBFixedString(4)> Dim pc_no As String
        Dim pay_3 As Double
        Dim pay_4 As Double
        Dim pay_5 As Double
        Dim pay_6 As Double
        Dim var_3 As Date
        <VBFixedString(1000)> Dim perm As String
        <VBFixedString(100)> Dim var_4 As String
        <VBFixedString(250)> Dim var_2 As String
        Dim var_5 As Double
        Dim var_6 As Double
        Dim var_8 As Double
        Dim e_date As Date
        <VBFixedString(8)> Dim var_12 As String
        Dim var_7 As Double
        Dim var_9 As Double
        Dim var_11 As Date
        Dim var_10 As Date
        <VBFixedString(250)> Dim cpu As String
        <VBFixedString(250)> Dim mac As String
        Dim check_ As Double
        <VBFixedString(5)> Dim passw As String
        Dim passt As Double
        Dim xvar_3 As Double
        <VBFixedString(250)> Dim xvar_4 As String
        <VBFixedString(250)> Dim xvar_5 As String
        <VBFixedString(250)> Dim xvar_6 As String
        Dim rtp As Date
        <VBFixedString(150)> Dim xvar_7 As String
        <VBFixedString(150)> Dim xvar_8 As String
        <VBFixedString(150)> Dim xvar_9 As String
        <VBFixedString(50)> Dim xvar_n1 As String
        <VBFixedString(50)> Dim xs_m As String
        Dim xag_1 As Double
        Dim xag_2 As Double
        Dim xag_3 As Double
        Dim xag_4 As Double
        Dim xag_5 As Double
        <VBFixedString(100)> Dim all_p As String
        <VBFixedString(100)> Dim tst_p As String
        <VBFixedString(100)> Dim prg_p As String
        Dim cr_date As Date
        <VBFixedString(100)> Dim sa As String
        <VBFixedString(500)> Dim coname As String
        <VBFixedString(50)> Dim s_t As String
    End Structure
End Module
