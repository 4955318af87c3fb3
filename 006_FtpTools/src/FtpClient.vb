Imports Microsoft.VisualBasic.Interaction
Imports System.Net.Dns
Imports System.Net.Mail
Imports System.Net
Imports System.IO
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.VisualBasic

''' <summary>
''' Wraps FTP uploads and downloads, update checks, activation checks, and a few network-adapter and
''' mail helpers in one class of mostly independent methods. Update checks list a server directory
''' and pick the matching line with the newest embedded timestamp. They compare it with a date
''' stored in a local random-access file and return the name plain when the server copy is newer, or
''' prefixed with "XXX" otherwise. Activation checks build a key from the wireless adapter's MAC and
''' a counter read from a local file, judge the dates in the matching server entry, then rename that
''' entry to record today's use. Several methods write shared fields such as up_file, xu_date and
''' the p-prefixed transfer fields, and the dialog-based transfers return whatever xresult holds
''' once the dialog closes.
''' </summary>
Public Class FtpClient
    Public Structure ActivationState
        ''' <summary>
        ''' VBFixedString makes perm occupy 250 characters when the structure is read or written
        ''' with FileGet/FilePut, so the record length stays constant.
        ''' </summary>
        <VBFixedString(250)> Dim perm As String
        Dim IsActive As Boolean
        Dim passw As String
    End Structure

    ''' <summary>
    ''' get_dir_list only appends names here, so get_del_file clears the list first to avoid acting
    ''' on a stale listing.
    ''' </summary>
    Public Dirlist As New List(Of String)
    ''' <summary>
    ''' Reads the whole local file into memory and sends it in one write over a passive connection
    ''' with a 20-second timeout, with ContentLength set from the byte count. Any failure, such as a
    ''' missing file, a rejected login or a timeout, surfaces as an exception to the caller, so the
    ''' only value ever returned is "ok".
    ''' </summary>
    Public Function FtpUploadFile(ByVal filetoupload As String, ByVal ftpuri As String, ByVal ftpusername As String, ByVal ftppassword As String) As String
        Dim ftprqst As FtpWebRequest
        ftprqst = DirectCast(WebRequest.Create(ftpuri), FtpWebRequest)
        ftprqst.Timeout = 20000
        ftprqst.Method = WebRequestMethods.Ftp.UploadFile
        ftprqst.Credentials = New NetworkCredential(ftpusername, ftppassword)
        ftprqst.UsePassive = True
        ''' Here we read the requested file into a byte()'' 
        Dim ftpfileinftpbytes() As Byte = IO.File.ReadAllBytes(filetoupload)
        ftprqst.ContentLength = ftpfileinftpbytes.Length
        Using ftpstrm As IO.Stream = ftprqst.GetRequestStream
            ftpstrm.Write(ftpfileinftpbytes, 0, ftpfileinftpbytes.Length)
            ftpstrm.Close()
        End Using
        ' Closing the request stream sends the data; GetResponse then waits for the server's
        ' completion reply before the method returns.
        ftprqst.GetResponse().Close()
        Return "ok"
    End Function

    ''' <summary>
    ''' Uploads to CompleteFTPPath plus "/" plus the target name, so CompleteFTPPath should not end
    ''' in a slash. When new_name is empty the local file's own name is used, so "C:\out\report.txt"
    ''' uploads as "report.txt". Credentials default to empty strings. Errors are not caught and
    ''' propagate to the caller.
    ''' </summary>
    Public Function uploadFileUsingFTP(ByVal CompleteFTPPath As String, ByVal CompleteLocalPath As String, ByVal new_name As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
        If new_name = "" Then
            Dim File As System.IO.FileInfo
            File = New System.IO.FileInfo(CompleteLocalPath)

            new_name = File.Name
        End If

        Dim NewFTPRequest As System.Net.FtpWebRequest
        NewFTPRequest = System.Net.WebRequest.Create(CompleteFTPPath & "/" & new_name)
        NewFTPRequest.Method = System.Net.WebRequestMethods.Ftp.UploadFile
        NewFTPRequest.Credentials = New System.Net.NetworkCredential(UName, PWD) 'assigns credentials (Username & Password)


        Dim MyFile As System.IO.FileStream
        MyFile = System.IO.File.OpenRead(CompleteLocalPath)

        ' Declaring the upper bound as Length - 1 gives exactly Length elements in VB, so an empty
        ' file yields a zero-length array and an empty upload.
        Dim ArrayObj(MyFile.Length - 1) As Byte

        MyFile.Read(ArrayObj, 0, ArrayObj.Length)
        MyFile.Close()
        MyFile = Nothing

        Dim RequestStream As System.IO.Stream = NewFTPRequest.GetRequestStream
        RequestStream.Write(ArrayObj, 0, ArrayObj.Length)
        RequestStream.Close()
        NewFTPRequest.GetResponse().Close()
        ' This five-second pause comes after the server has already answered, so it only delays
        ' the caller before True is returned.
        System.Threading.Thread.Sleep(5000)

        NewFTPRequest = Nothing

        Return True


    End Function


    ''' <summary>
    ''' Streams the file in chunks rather than loading it whole, so memory use stays flat for large
    ''' files. The URL is FtpLink and new_name joined with no separator, so FtpLink must end in "/".
    ''' Any exception, including one from GetResponse, is swallowed and reported as False.
    ''' </summary>
    Public Function fast_upload(ByVal FtpLink As String, ByVal CompleteLocalPath As String, ByVal new_name As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")


        Dim request As WebRequest


        request = WebRequest.Create(FtpLink & new_name)
        request.Credentials = New System.Net.NetworkCredential(UName, PWD)
        request.Method = WebRequestMethods.Ftp.UploadFile

        ' This setting is process-wide: it changes the default concurrent connection limit per
        ' ServicePoint for all later requests, not just this one.
        System.Net.ServicePointManager.DefaultConnectionLimit = 10
        Try


            Using sourceStream As Stream = File.OpenRead(CompleteLocalPath)


                Using requestStream As Stream = request.GetRequestStream()
                    ' New Byte(10239) declares an upper bound of 10239, which gives a 10,240-byte
                    ' buffer.
                    Dim buffer As Byte() = New Byte(10239) {}
                    Dim bytesRead As Integer

                    Do
                        ' Read returns 0 only at end of file, which ends the loop; a short read
                        ' simply writes fewer bytes.
                        bytesRead = sourceStream.Read(buffer, 0, buffer.Length)

                        If bytesRead > 0 Then

                            requestStream.Write(buffer, 0, bytesRead)
                        End If


                    Loop While bytesRead > 0
                End Using


            End Using
            request.GetResponse().Close()

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Lists xsvr with detailed output and returns True as soon as any line contains xfile,
    ''' compared case-sensitively under VB's default binary compare. It returns False when the
    ''' listing ends without a match, and a connection or login failure jumps to L1 and also returns
    ''' False. up_file is reset to empty as a side effect.
    ''' </summary>
    Public Function get_file(ByVal xsvr As String, ByVal xuser As String, ByVal xpass As String, ByVal yt As String, ByVal path As String, ByVal xfile As String) As Boolean
        up_file = ""

        Dim listing_request As FtpWebRequest


        listing_request = CType(WebRequest.Create(xsvr), FtpWebRequest)
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        listing_request.Proxy = myproxy
        listing_request.Credentials = New NetworkCredential(xuser, xpass)

        listing_request.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        On Error GoTo L1
        Dim FTPresponse As FtpWebResponse = CType(listing_request.GetResponse(), FtpWebResponse)
        Dim FTPStream As Stream = FTPresponse.GetResponseStream()
        Dim FTPread As New StreamReader(FTPStream)
        Dim ftp_file As String
        Dim ARY() As String
        Dim i As Integer
        Dim listing_line As String
        Dim indx, name_length As Integer
        Dim file_name As String
        Dim ss As String
        ss = yt
        name_length = Len(xfile)
        Dim my_min As Date = #12/31/2000#
        get_file = False
        While True
            ' Each ReadLine returns one line, so Split normally yields a single element. Reading
            ' stops at end of stream, where Nothing has Len 0, or at the first blank line.
            ftp_file = FTPread.ReadLine()

            If Len(ftp_file) < 1 Then
                Exit While
            End If
            ARY = Split(ftp_file, vbCrLf)
            For i = 0 To UBound(ARY)
                If Len(ARY(i)) > 0 Then
                    listing_line = ARY(i)
                    indx = InStr(1, listing_line, xfile)
                    If indx > 0 Then
                        ' Mid starts at the match position and takes the length of xfile, so this
                        ' compares the matched text with xfile.
                        file_name = Mid(listing_line, indx, name_length)
                        If file_name = xfile Then
                            get_file = True

                            ' Exit While leaves both loops at once and goes straight to closing
                            ' the reader and the response.
                            Exit While
                        End If
                    End If
                End If


            Next
        End While
        FTPread.Close()
        FTPresponse.Close()
        Exit Function
L1:
        Return (False)
    End Function
    ''' <summary>
    ''' Shows the text from GetMACAll in a message box; the function sets no return value of its
    ''' own.
    ''' </summary>
    Public Function get_mac() As String
        Dim mac As String = GetMACAll()
        MsgBox(mac)
        Exit Function

    End Function
    ''' <summary>
    ''' The value returned is the text of an IP address: the last unicast address of the last
    ''' Ethernet adapter with a non-empty physical address. If no adapter qualifies, IPAddrdiss is
    ''' never assigned and Nothing is returned. The sMacAddress array grows by one slot per adapter
    ''' through ReDim Preserve.
    ''' </summary>
    Public Function GetMACAll() As String

        Dim i As Integer = 0

        Dim sMacAddress(0) As String

        Dim y As Integer = 0

        Dim xmac As String = ""

        Dim IPAddrdiss As String

        For Each adapter As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces



            ReDim Preserve sMacAddress(i)

            sMacAddress(i) = String.Format("{0}", adapter.GetPhysicalAddress())

            If adapter.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Ethernet Then

                If Not sMacAddress(i) = "" Then

                    Dim uniCast = adapter.GetIPProperties.UnicastAddresses


                    Dim uni = adapter.GetIPProperties.UnicastAddresses
                    Dim prop = adapter.GetIPProperties


                    ' Each pass overwrites IPAddrdiss, so only the final entry in the adapter's
                    ' unicast list survives, whether it is IPv4 or IPv6.
                    For Each ipaddr As System.Net.NetworkInformation.UnicastIPAddressInformation In uni
                        IPAddrdiss = ipaddr.Address.ToString()
                    Next
                    y = y + 1
                End If
            End If

            i = i + 1

        Next
        Return IPAddrdiss
    End Function
    ''' <summary>
    ''' Finds the newest update for prefix yt on the update server and compares it with the date
    ''' stored in path\Update&lt;prg&gt;.TAM. It returns the remote name when the server copy is
    ''' newer, or "XXX" followed by the name otherwise, so callers can test for the prefix. Any
    ''' error, including listing digits that do not parse, jumps to L0 and returns "XXX" plus
    ''' whatever up_file held at that point. up_file and xu_date stay set for other code to read.
    ''' </summary>
    Public Function get_update(ByVal yt As String, ByVal path As String, ByVal prg As Integer) As String
        up_file = ""
        On Error GoTo L0


        Dim FTPUpdates As FtpWebRequest


        FTPUpdates = CType(WebRequest.Create("ftp://files.example"), FtpWebRequest)
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        FTPUpdates.Proxy = myproxy
        FTPUpdates.Credentials = New NetworkCredential("updates@files.example", My.Settings.UpdatesPassword)
        FTPUpdates.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim FTPresponse As FtpWebResponse = CType(FTPUpdates.GetResponse(), FtpWebResponse)
        Dim FTPStream As Stream = FTPresponse.GetResponseStream()
        Dim FTPread As New StreamReader(FTPStream)
        Dim ftp_file As String
        Dim ARY() As String
        Dim i As Integer
        Dim listing_line As String
        Dim xkind As String
        Dim indx As Integer
        Dim xyear As Integer
        Dim xmont As Integer
        Dim xday As Integer
        Dim xhour As Integer
        Dim xmin As Integer
        Dim xdate As Date
        Dim xtime As Date
        Dim xdatetime As Date
        ' This floor means only files stamped later than it can be picked; with no match up_file
        ' stays empty and xu_date ends equal to the floor.
        Dim latest_date As Date = #12/31/2000#
        Dim file_name As String
        Dim prefix_length As Integer
        prefix_length = Len(yt)
        While True
            ftp_file = FTPread.ReadLine()

            If Len(ftp_file) < 1 Then
                Exit While
            End If
            ARY = Split(ftp_file, vbCrLf)
            For i = 0 To UBound(ARY)
                If Len(ARY(i)) > 0 Then
                    listing_line = ARY(i)

                    ' Matching is case-insensitive because both sides are upper-cased.
                    If InStr(UCase(listing_line), UCase(yt)) > 0 Then

                        indx = InStr(1, UCase(listing_line), UCase(yt))
                        ' The name is the prefix plus 28 characters from the match. Field
                        ' positions are relative to the prefix: with a 3-character yt, the year is
                        ' read from characters 4-7, month 9-10, day 12-13, hour 15-16 and minute
                        ' 18-19, with one separator between fields.
                        file_name = Mid(listing_line, indx, 28 + prefix_length)
                        ' Assigning a Mid result to an Integer converts the text, and non-digits
                        ' raise an error that lands in L0.
                        xyear = Mid(Trim(file_name), prefix_length + 1, 4)
                        xhour = Mid(Trim(file_name), prefix_length + 12, 2)
                        xday = Mid(Trim(file_name), prefix_length + 9, 2)
                        xmont = Mid(Trim(file_name), prefix_length + 6, 2)
                        xmin = Mid(Trim(file_name), prefix_length + 15, 2)
                        xdate = DateSerial(xyear, xmont, xday)
                        xtime = TimeSerial(xhour, xmin, 0)
                        ' Joining the date and time as text and assigning the result to a Date
                        ' reparses the string under the current culture's date format.
                        xdatetime = xdate & " " & xtime
                        ' Strict greater-than keeps the first of two entries with equal
                        ' timestamps.
                        If xdatetime > latest_date Then

                            latest_date = xdatetime

                            up_file = file_name

                        End If


                    End If

                End If

            Next

        End While
        xu_date = latest_date

        Dim y_path As String
        y_path = path
        ' Makes sure path ends in a backslash before the file name is appended.
        If Right(y_path, 1) <> "\" Then
            y_path = Trim(y_path & "\")
        End If
        path = y_path


        Dim file_DATE As Date
        Dim m_mydate As my_date
        Dim file_number As Integer
        file_number = FreeFile()

        ' When the .TAM file is missing, file_DATE keeps Date's default of year 1, so xu_date
        ' always compares greater and the plain name is returned; with no listing match that name
        ' is empty.
        If Dir(path & "Update" & Trim(Str(prg)) & ".TAM", FileAttribute.Normal) = "" Then

        Else
            ' Opens the file in Random mode with a record length equal to the size of my_date, and
            ' only record 1 is read.
            FileSystem.FileOpen(file_number, path & "Update" & Trim(Str(prg)) & ".TAM", OpenMode.Random, , , Len(m_mydate))
            FileGet(file_number, m_mydate, 1)
            file_DATE = m_mydate.xd
            FileSystem.FileClose(file_number)
        End If

        If xu_date > file_DATE Then

            get_update = up_file
        Else
            get_update = "XXX" & up_file

        End If


        FTPread.Close()
        FTPresponse.Close()
        Exit Function
L0:
        If FTPresponse IsNot Nothing Then FTPresponse.Close()
        Return "XXX" & up_file

    End Function
    ''' <summary>
    ''' Lists the update server with the supplied login. For every line containing yt, it cuts a
    ''' name out of the line and downloads it through down_file into path. get_sec holds only the
    ''' result of the last download attempted. If no line matched, xfile is still Nothing, which VB
    ''' compares equal to "", so False is returned; any error also returns False.
    ''' </summary>
    Public Function get_sec(ByVal yt As String, ByVal path As String, ByVal prg As Integer, ByVal xu As String, ByVal xp As String) As Boolean
        On Error GoTo L0

        Dim FTPUpdates As FtpWebRequest


        FTPUpdates = CType(WebRequest.Create("ftp://files.example"), FtpWebRequest)
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        FTPUpdates.Proxy = myproxy
        FTPUpdates.Credentials = New NetworkCredential(xu, xp)

        FTPUpdates.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim FTPresponse As FtpWebResponse = CType(FTPUpdates.GetResponse(), FtpWebResponse)
        Dim FTPStream As Stream = FTPresponse.GetResponseStream()
        Dim FTPread As New StreamReader(FTPStream)
        Dim ftp_file As String
        Dim ARY() As String
        Dim i As Integer
        Dim down_file As String
        Dim indx As Integer
        Dim yxx, ss As String
        Dim zz As Integer
        Dim indxf As Short
        Dim xfile As String
        ss = yt
        zz = Len(ss)
        Dim my_min As Date = #12/31/2000#
        While True
            ftp_file = FTPread.ReadLine()

            If Len(ftp_file) < 1 Then
                Exit While
            End If
            ARY = Split(ftp_file, vbCrLf)
            For i = 0 To UBound(ARY)
                If Len(ARY(i)) > 0 Then
                    down_file = ARY(i)
                    If InStr(down_file, ss) > 0 Then
                        indx = InStr(1, down_file, ss)
                        indxf = InStr(1, down_file, ".sec")
                        xfile = Mid(down_file, indx, indxf + 4 + zz)
                        up_file = xfile
                        ' up_file is updated on every match, so after the loop it holds the last
                        ' name found.
                        get_sec = Me.down_file("ftp://files.example", up_file, path, xu, xp)

                    End If

                End If
            Next

        End While
        FTPread.Close()
        FTPresponse.Close()
        If xfile = "" Then
            Return False
        Else
            Return get_sec
        End If
L0:
        Return False

    End Function


    ''' <summary>
    ''' Downloads xsec_f from the update server into memory and writes it to down_p &amp; xsec_f,
    ''' replacing any existing file. The name is joined to down_p with no separator, so down_p must
    ''' end in one. IsInsideFolder runs before the download and rejects names that resolve outside
    ''' down_p. Every failure returns False.
    ''' </summary>
    Public Function down_sec(ByVal xsec_f As String, ByVal down_p As String, ByVal yuser As String, ByVal ypass As String) As Boolean

        Dim ftp_conn As System.Net.WebClient = New System.Net.WebClient
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        ftp_conn.Proxy = myproxy
        ftp_conn.Credentials = New NetworkCredential(yuser, ypass)

        Try

            If Not IsInsideFolder(down_p, xsec_f) Then
                Return False
            End If
            Dim my_file As Byte() = ftp_conn.DownloadData("ftp://files.example/" & xsec_f)
            Dim n_file As System.IO.FileStream
            n_file = System.IO.File.Create(down_p & xsec_f)

            n_file.Write(my_file, 0, my_file.Length)
            n_file.Close()

        Catch ex As Exception
            Return False

        End Try

        Return True
    End Function
    ''' <summary>
    ''' Downloads xsvr/xsec_f and writes it to down_p\xsec_f. Unlike down_sec, a backslash is
    ''' inserted, so down_p should not end in one. The folder check uses the same joined form before
    ''' any network traffic, and all errors return False.
    ''' </summary>
    Public Function down_file(ByVal xsvr As String, ByVal xsec_f As String, ByVal down_p As String, ByVal yuser As String, ByVal ypass As String) As Boolean

        Dim ftp_conn As System.Net.WebClient = New System.Net.WebClient
        ftp_conn.Credentials = New NetworkCredential(yuser, ypass)
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        ftp_conn.Proxy = myproxy

        Try

            If Not IsInsideFolder(down_p & "\", xsec_f) Then
                Return False
            End If
            Dim my_file As Byte() = ftp_conn.DownloadData(xsvr & "/" & xsec_f)
            Dim n_file As System.IO.FileStream
            n_file = System.IO.File.Create(down_p & "\" & xsec_f)

            n_file.Write(my_file, 0, my_file.Length)
            n_file.Close()

        Catch ex As Exception
            Return False

        End Try

        Return True
    End Function
    ''' <summary>
    ''' The download happens before the folder check, so a rejected name still costs a transfer but
    ''' nothing is written. down_p must end in a separator.
    ''' </summary>
    Public Function down_updl(ByVal xsec_f As String, ByVal down_p As String, ByVal xserver As String, ByVal xuser_n As String, ByVal xpass As String) As Boolean

        Dim ftp_conn As System.Net.WebClient = New System.Net.WebClient
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        ftp_conn.Proxy = myproxy
        ftp_conn.Credentials = New NetworkCredential(xuser_n, xpass)


        Try
            Dim my_file As Byte() = ftp_conn.DownloadData(xserver & "/" & xsec_f)
            If Not IsInsideFolder(down_p, xsec_f) Then
                Return False
            End If
            Dim n_file As System.IO.FileStream
            n_file = System.IO.File.Create(down_p & xsec_f)

            n_file.Write(my_file, 0, my_file.Length)
            n_file.Close()

        Catch ex As Exception
            Return False

        End Try

        Return True
    End Function
    ''' <summary>
    ''' Works like down_updl, but fixed to the update server and its stored credentials.
    ''' </summary>
    Public Function down_upd(ByVal xsec_f As String, ByVal down_p As String) As Boolean

        Dim ftp_conn As System.Net.WebClient = New System.Net.WebClient
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        ftp_conn.Proxy = myproxy
        ftp_conn.Credentials = New NetworkCredential("updates@files.example", My.Settings.UpdatesPassword)

        Try
            Dim my_file As Byte() = ftp_conn.DownloadData("ftp://files.example/" & xsec_f)
            If Not IsInsideFolder(down_p, xsec_f) Then
                Return False
            End If
            Dim n_file As System.IO.FileStream
            n_file = System.IO.File.Create(down_p & xsec_f)

            n_file.Write(my_file, 0, my_file.Length)
            n_file.Close()

        Catch ex As Exception
            Return False

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Confirms that folder &amp; fileName resolves inside folder. Appending "x" and taking the
    ''' directory name normalizes the base: "C:\data\" becomes "C:\data\x", then "C:\data", and the
    ''' separator is restored. A name such as "..\a.txt" resolves to "C:\a.txt" and fails the prefix
    ''' test. The length test rejects an empty name that resolves to the folder itself. If folder
    ''' lacks a trailing separator, the base becomes its parent directory.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal folder As String, ByVal fileName As String) As Boolean
        Dim baseDir As String = Path.GetDirectoryName(Path.GetFullPath(folder & "x"))
        Dim target As String = Path.GetFullPath(folder & fileName)
        If Not baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            baseDir &= Path.DirectorySeparatorChar
        End If
        ' The comparison ignores case, as Windows paths do.
        Return target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) AndAlso target.Length > baseDir.Length
    End Function

    ''' <summary>
    ''' Passes its arguments to downForm only through shared fields set before the modal dialog
    ''' opens. It returns whatever xresult holds after the dialog closes, so calls must not overlap.
    ''' </summary>
    Public Function down_updatep(ByVal FtpLink As String, ByVal CompleteLocalPath As String, ByVal new_name As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
        Dim download_form As New downForm
        PFtpLink = FtpLink
        pCompleteLocalPath = CompleteLocalPath
        pnew_name = new_name
        pUName = UName
        pPWD = PWD

        download_form.ShowDialog()
        Return xresult

    End Function

    ''' <summary>
    ''' Uses the same hand-off through shared fields and xresult as down_updatep, but through the
    ''' fast_up dialog.
    ''' </summary>
    Public Function new_upload(ByVal FtpLink As String, ByVal CompleteLocalPath As String, ByVal new_name As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
        Dim upload_form As New fast_up
        PFtpLink = FtpLink
        pCompleteLocalPath = CompleteLocalPath
        pnew_name = new_name
        pUName = UName
        pPWD = PWD

        upload_form.ShowDialog()
        Return xresult

    End Function
    ''' <summary>
    ''' Enables or disables the adapter with the given DeviceID through WMI's Win32_NetworkAdapter
    ''' class, and reports success when the method's ReturnValue is 0. A ManagementException is
    ''' caught and the function falls through to its default of False; other exceptions propagate.
    ''' </summary>
    Public Function network_ad_enab(ByVal nicId As Integer, ByVal enabled As Boolean) As Boolean
        Try
            Dim naTargetNic As New Management.ManagementObject("root\CIMV2",
                                                        String.Format("Win32_NetworkAdapter.DeviceID='{0}'",
                                                                      nicId.ToString), Nothing)
            Dim actionToTake As String = IIf(enabled, "enable", "disable")
            Dim mboStatus As Management.ManagementBaseObject = naTargetNic.InvokeMethod(actionToTake, Nothing, Nothing)
            Return mboStatus("ReturnValue") = 0
        Catch ex As Management.ManagementException
        End Try
    End Function

    ''' <summary>
    ''' Uses the same hand-off as new_upload, but also sets Pext from ext before showing the
    ''' uploade_f dialog.
    ''' </summary>
    Public Function upload_file(ByVal FtpLink As String, ByVal CompleteLocalPath As String, ByVal new_name As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "", Optional ByVal ext As String = "") As Boolean
        Dim upload_form As New uploade_f
        PFtpLink = FtpLink
        pCompleteLocalPath = CompleteLocalPath
        pnew_name = new_name
        pUName = UName
        pPWD = PWD
        Pext = ext

        upload_form.ShowDialog()
        Return xresult

    End Function


    ''' <summary>
    ''' Does the same as get_update, but against the Updates folder on the configured UpdatesServer
    ''' with the backup login. Return values, the "XXX" prefix and error handling are identical.
    ''' </summary>
    Public Function get_updateL(ByVal yt As String, ByVal path As String, ByVal prg As Integer) As String
        up_file = ""
        On Error GoTo L0


        Dim FTPUpdates As FtpWebRequest


        FTPUpdates = CType(WebRequest.Create("ftp://" & My.Settings.UpdatesServer & "/Updates"), FtpWebRequest)
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        FTPUpdates.Proxy = myproxy
        FTPUpdates.Credentials = New NetworkCredential("backup@backup.example", My.Settings.BackupPassword)
        FTPUpdates.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim FTPresponse As FtpWebResponse = CType(FTPUpdates.GetResponse(), FtpWebResponse)
        Dim FTPStream As Stream = FTPresponse.GetResponseStream()
        Dim FTPread As New StreamReader(FTPStream)
        Dim ftp_file As String
        Dim ARY() As String
        Dim i As Integer
        Dim listing_line As String
        Dim xkind As String
        Dim indx As Integer
        Dim xyear As Integer
        Dim xmont As Integer
        Dim xday As Integer
        Dim xhour As Integer
        Dim xmin As Integer
        Dim xdate As Date
        Dim xtime As Date
        Dim xdatetime As Date
        Dim latest_date As Date = #12/31/2000#
        Dim file_name As String
        Dim prefix_length As Integer
        prefix_length = Len(yt)
        While True
            ftp_file = FTPread.ReadLine()

            If Len(ftp_file) < 1 Then
                Exit While
            End If
            ARY = Split(ftp_file, vbCrLf)
            For i = 0 To UBound(ARY)
                If Len(ARY(i)) > 0 Then
                    listing_line = ARY(i)

                    ' Plain InStr uses the default binary compare, so here yt's case must match
                    ' the listing, unlike get_update.
                    If InStr(listing_line, yt) > 0 Then

                        indx = InStr(1, listing_line, yt)
                        file_name = Mid(listing_line, indx, 28 + prefix_length)
                        xyear = Mid(Trim(file_name), prefix_length + 1, 4)
                        xhour = Mid(Trim(file_name), prefix_length + 12, 2)
                        xday = Mid(Trim(file_name), prefix_length + 9, 2)
                        xmont = Mid(Trim(file_name), prefix_length + 6, 2)
                        xmin = Mid(Trim(file_name), prefix_length + 15, 2)
                        xdate = DateSerial(xyear, xmont, xday)
                        xtime = TimeSerial(xhour, xmin, 0)
                        xdatetime = xdate & " " & xtime
                        If xdatetime > latest_date Then

                            latest_date = xdatetime

                            up_file = file_name

                        End If


                    End If

                End If

            Next

        End While
        xu_date = latest_date

        Dim y_path As String
        y_path = path
        If Right(y_path, 1) <> "\" Then
            y_path = Trim(y_path & "\")
        End If
        path = y_path


        Dim file_DATE As Date
        Dim m_mydate As my_date
        Dim file_number As Integer
        file_number = FreeFile()

        If Dir(path & "Update" & Trim(Str(prg)) & ".TAM", FileAttribute.Normal) = "" Then

        Else
            FileSystem.FileOpen(file_number, path & "Update" & Trim(Str(prg)) & ".TAM", OpenMode.Random, , , Len(m_mydate))
            FileGet(file_number, m_mydate, 1)
            file_DATE = m_mydate.xd
            FileSystem.FileClose(file_number)
        End If

        If xu_date > file_DATE Then

            get_updateL = up_file
        Else
            get_updateL = "XXX" & up_file

        End If


        FTPread.Close()
        FTPresponse.Close()
        Exit Function
L0:
        If FTPresponse IsNot Nothing Then FTPresponse.Close()
        Return "XXX" & up_file

    End Function
    ''' <summary>
    ''' Renames OldFile, appended directly to TheServerURL, to NewName using the activation login.
    ''' It returns True only when the server answers with FileActionOK (250); any other status or
    ''' any exception gives False.
    ''' </summary>
    Public Function RenameFileOnServer(ByVal TheServerURL As String, ByVal OldFile As String, ByVal NewName As String) As Boolean
        Dim Myrequest As FtpWebRequest = DirectCast(WebRequest.Create(TheServerURL & OldFile), FtpWebRequest)

        Myrequest.Credentials = New NetworkCredential("activation@files.example", "<ACTIVATION_PASSWORD>")
        Myrequest.Method = WebRequestMethods.Ftp.Rename
        Myrequest.RenameTo = NewName
        Dim Myresponse As FtpWebResponse
        RenameFileOnServer = False
        Try
            Myresponse = DirectCast(Myrequest.GetResponse, FtpWebResponse)
            Dim responseDescription = Myresponse.StatusDescription
            Dim xx = Myresponse.StatusCode
            Select Case xx

                Case FtpStatusCode.FileActionOK
                    RenameFileOnServer = True
                Case Else
                    RenameFileOnServer = False


            End Select


        Catch ex As Exception

            RenameFileOnServer = False

        End Try

        Return RenameFileOnServer

    End Function

    ''' <summary>
    ''' Deletes TheServerURL &amp; OldFile with the activation login. It returns True only on
    ''' FileActionOK and False for any other status or error.
    ''' </summary>
    Public Function DeleteFileOnServer(ByVal TheServerURL As String, ByVal OldFile As String) As Boolean
        Dim Myrequest As FtpWebRequest = DirectCast(WebRequest.Create(TheServerURL & OldFile), FtpWebRequest)

        Myrequest.Credentials = New NetworkCredential("activation@files.example", "<ACTIVATION_PASSWORD>")
        Myrequest.Method = WebRequestMethods.Ftp.DeleteFile

        Dim Myresponse As FtpWebResponse
        DeleteFileOnServer = False
        Try
            Myresponse = DirectCast(Myrequest.GetResponse, FtpWebResponse)
            Dim responseDescription = Myresponse.StatusDescription
            Dim xx = Myresponse.StatusCode
            Select Case xx

                Case FtpStatusCode.FileActionOK
                    DeleteFileOnServer = True
                Case Else
                    DeleteFileOnServer = False


            End Select

        Catch ex As Exception

            DeleteFileOnServer = False

        End Try

        Return DeleteFileOnServer
    End Function


    ''' <summary>
    ''' Creates a directory on the configured folder server at the given port; an xport of " 21 "
    ''' becomes ":21" after trimming. Errors are shown in a message box rather than raised, and the
    ''' function returns nothing on either path.
    ''' </summary>
    Public Function creat_folder(ByRef filepathinftp As String, ByRef password As String, ByRef username As String, ByRef xport As String)

        Dim ftpreq As FtpWebRequest = FtpWebRequest.Create("ftp://" & My.Settings.FolderServer & ":" & Trim(xport) & "/" & filepathinftp)
        Try

            ftpreq.Credentials = New NetworkCredential(username, password)
            ftpreq.Method = WebRequestMethods.Ftp.MakeDirectory
            Dim ftpResponse As FtpWebResponse = ftpreq.GetResponse()
            ftpResponse = ftpreq.GetResponse()
            ftpResponse.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Resolves the host and returns its first listed address as text, or "Not Found" if resolution
    ''' throws.
    ''' </summary>
    Public Function get_ip(ByVal Nhostname As String) As String
        Try
            get_ip = System.Net.Dns.GetHostByName(Nhostname).AddressList.GetValue(0).ToString
        Catch ex As Exception
            get_ip = "Not Found"
        End Try

    End Function
    Public Function GetPrimaryNic(ByVal xmac As String) As String
        Dim dispStr As String = "False"
        Dim myCollection As New Collection
        GetPrimaryNic = False
        For Each ni As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces

            For Each GatewayIPAddressInformation As System.Net.NetworkInformation.GatewayIPAddressInformation In ni.GetIPProperties().GatewayAddresses

                If ni.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Ethernet AndAlso (GatewayIPAddressInformation.Address.ToString <> "0.0.0.0" And ni.OperationalStatus.ToString = "Up") Then
                    Dim mac_address As String
                    ' st_adrr adds dashes so the physical address can be compared with xmac in
                    ' "AA-BB-CC-DD-EE-FF" form.
                    mac_address = st_adrr(ni.GetPhysicalAddress.ToString)
                    If mac_address = Trim(xmac) Then
                        myCollection.Add("Interface GUID: " & ni.Id)
                        myCollection.Add("Name:".PadRight(15) & ni.Name)

                        myCollection.Add("Status:".PadRight(15) & ni.OperationalStatus.ToString)
                        myCollection.Add("Status:".PadRight(15) & (ni.Speed / 1000000).ToString("#,000") & " Mbps")
                        For Each ip As System.Net.NetworkInformation.UnicastIPAddressInformation In ni.GetIPProperties.UnicastAddresses
                            myCollection.Add("IP Address:".PadRight(15) & ip.Address.ToString)
                            myCollection.Add("Subnet:".PadRight(15) & ip.IPv4Mask.ToString)
                        Next
                        myCollection.Add("Gateway:".PadRight(15) & GatewayIPAddressInformation.Address.ToString)
                        For Each dnsAddr As System.Net.IPAddress In ni.GetIPProperties.DnsAddresses
                            myCollection.Add("DNS entry:".PadRight(15) & dnsAddr.ToString)
                        Next
                        Dim props As System.Net.NetworkInformation.IPInterfaceProperties = ni.GetIPProperties

                        If props IsNot Nothing Then
                            myCollection.Add("DNS Enabled:".PadRight(15) & props.IsDnsEnabled.ToString)
                            myCollection.Add("Dynamic DNS:".PadRight(15) & props.IsDynamicDnsEnabled.ToString)
                        End If
                        Dim adapterProperties As System.Net.NetworkInformation.IPv4InterfaceProperties = ni.GetIPProperties().GetIPv4Properties()
                        If adapterProperties IsNot Nothing Then
                            dispStr = adapterProperties.IsDhcpEnabled.ToString

                        End If

                    End If
                End If
            Next

        Next
        GetPrimaryNic = dispStr
    End Function
    ''' <summary>
    ''' Sends one message with a single file attachment over SMTP on port 587 with SSL, logging in
    ''' with the sender's own address and password. An unreadable attachment path, a rejected login
    ''' or a send error shows a message box and returns False. Disposing the MailMessage also
    ''' disposes its attachment.
    ''' </summary>
    Public Function send_email(ByVal ysubject As String, ByVal to_addr As String, ByVal from_addr As String, ByVal from_pass As String, ByVal xbody As String, ByVal xatt As String) As Boolean
        Try

            Using mail As New MailMessage
                mail.Subject = ysubject
                mail.To.Add(to_addr)
                mail.From = New MailAddress(from_addr)
                mail.Attachments.Add(New System.Net.Mail.Attachment(xatt))

                mail.Body = xbody

                Dim smtp As New SmtpClient("smtp.live.com")
                smtp.EnableSsl = True
                smtp.Credentials = New NetworkCredential(from_addr, from_pass)
                smtp.Port = 587
                smtp.Send(mail)
                Return True
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Error")
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Probes whether filepathinftp exists by sending NLST for it to the folder server. Any
    ''' response means True, and a 550 ActionNotTakenFileUnavailable reply means False. Other
    ''' WebExceptions fall through to the Boolean default of False, while non-web exceptions
    ''' propagate. ftpreq is typed Object, so its members are bound at run time.
    ''' </summary>
    Public Function chk_folder(ByRef filepathinftp As String, ByRef password As String, ByRef username As String, ByRef xport As String) As Boolean

        Dim ftpreq As Object = FtpWebRequest.Create("ftp://" & My.Settings.FolderServer & ":" & Trim(xport) & "/" & filepathinftp)
        ftpreq.Credentials = New NetworkCredential(username, password)
        ' "NLST" is the raw FTP command behind WebRequestMethods.Ftp.ListDirectory.
        ftpreq.Method = "NLST"

        Dim ftpResponse As FtpWebResponse
        Try
            ftpResponse = ftpreq.GetResponse()
            Using (ftpResponse)

                Return True
            End Using
        Catch ex As Net.WebException
            ftpResponse = ex.Response

            If ftpResponse IsNot Nothing AndAlso ftpResponse.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable Then
                Return False
            End If
        End Try

    End Function
    ''' <summary>
    ''' Deletes the file at the full URL filepathinftp. Every exception is swallowed, so the caller
    ''' gets no signal of success or failure.
    ''' </summary>
    Public Function deletefile(ByRef filepathinftp As String, ByRef password As String, ByRef username As String)

        Dim ftpreq As FtpWebRequest = FtpWebRequest.Create(filepathinftp)

        Try

            ftpreq.Credentials = New NetworkCredential(username, password)
            ftpreq.Method = WebRequestMethods.Ftp.DeleteFile

            Dim ftpResponse As FtpWebResponse
            ftpResponse = ftpreq.GetResponse()
            ftpResponse = ftpreq.GetResponse()
            ftpResponse.Close()

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns the formatted physical address of the first 802.11 adapter that reports a non-empty
    ''' one, or "" if there is none. chk_act builds its activation key from this value, so with no
    ''' such adapter the key starts with "=".
    ''' </summary>
    Public Function GetMAC() As String
        Dim i As Integer = 0

        Dim sMacAddress(0) As String

        GetMAC = ""

        For Each adapter As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces

            ReDim Preserve sMacAddress(i)

            sMacAddress(i) = String.Format("{0}", adapter.GetPhysicalAddress())

            If adapter.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Wireless80211 Then

                If Not sMacAddress(i) = "" Then

                    GetMAC = st_adrr(sMacAddress(i))

                    Exit For

                End If

            End If

            i = i + 1

        Next
    End Function
    Public Function st_adrr(ByVal mac As String) As String
        ' Inserts dashes between each pair of the first 12 characters, so "AABBCCDDEEFF" becomes
        ' "AA-BB-CC-DD-EE-FF". Shorter input still gets all five dashes, with empty groups.
        st_adrr = Mid(mac, 1, 2) & "-" & Mid(mac, 3, 2) & "-" & Mid(mac, 5, 2) & "-" & Mid(mac, 7, 2) & "-" & Mid(mac, 9, 2) & "-" & Mid(mac, 11, 2)
    End Function
    ''' <summary>
    ''' Decides whether this machine's activation is still valid and records today's use on the
    ''' server. The key is the MAC, "=", and the counter from bian3.FIL plus one as two digits. The
    ''' matching server entry has the form key=validdate=lastdate.dat, with both dates 10 characters
    ''' long. Activation holds when today is at most 15 days past the valid date and the stored
    ''' last-use date is not later than today.
    ''' </summary>
    Public Function chk_act(ByVal App_path As String) As Boolean
        Dim mac As String
        Dim valid_date As Date
        Dim check_date As Date
        Dim ret As Boolean = False
        Dim xmac_act As String
        Dim last_d As Date
        Dim mr As FtpClient.ActivationState
        Dim xfile As String
        Dim yrow As String
        Dim renamed As Boolean
        mr.IsActive = False
        mr.passw = ""
        mr.perm = ""
        Dim xval As Integer
        mac = GetMAC()
        Dim x_VAl As Short
        xval = FreeFile()
        ' The record length is Len of a Short, so record 1 holds exactly one 2-byte counter.
        FileSystem.FileOpen(xval, App_path & "bian3.FIL", OpenMode.Random, , , Len(x_VAl))
        FileGet(xval, x_VAl, 1)
        FileClose(xval)
        Dim ff As Short
        ff = x_VAl
        check_date = Now.Date
        ' The counter plus one is padded and cut to two digits: a stored 4 gives "05", and a
        ' stored 99 gives "100", which Right cuts to "00".
        xfile = mac & "=" & Right("00" & Trim(Str(ff + 1)), 2)
        yrow = get_tmp_act(xfile)
        ' With no server entry, valid_date keeps Date's default, so the 15-day window ends in year
        ' 1 and ret becomes False below.
        If yrow = "" Then
            mr.IsActive = False
        Else
            ' Character Len(xfile)+1 is the "=" after the key, so the valid date starts one later,
            ' and the last-use date starts after the next "=" at Len(xfile)+13. Both are converted
            ' to Date under the current culture.
            valid_date = Mid(yrow, Len(xfile) + 2, 10)
            last_d = Mid(yrow, Len(xfile) + 13, 10)

        End If
        Dim calc_d As Date
        ' A valid date on the 1st of a month accepts checks up to and including the 16th.
        calc_d = DateAdd(DateInterval.Day, 15, valid_date)
        If Now.Date <= calc_d Then
            ret = True

        Else
            ret = False
        End If
        If ret = True Then
            ' A last-use date later than today fails the check even inside the 15-day window.
            If last_d > Now.Date Then
                ret = False
                last_d = #1/1/3000#

            Else
                last_d = Now.Date
            End If

        End If

        If ret = False Then
            mr.IsActive = False
            Return ret
        End If
        ' Keeps the key, "=" and the 10-character valid date, then appends today's date and
        ' ".dat". The result is exactly 26 + Len(key) characters, the length get_tmp_act cuts.
        xmac_act = Mid(yrow, 1, Len(xfile) + 11)
        xmac_act = xmac_act & "=" & Format(last_d, "yyyy-MM-dd") & ".dat"

        Dim tk As Object = New FtpClient
        ' The rename runs through a fresh FtpClient held as Object, so the call is late-bound, and
        ' its result does not affect the return value.
        renamed = tk.RenameFileOnServer("ftp://files.example/", yrow, xmac_act)
        Return ret
    End Function

    ''' <summary>
    ''' Lists the activation folder and returns the text starting where xname appears, matched
    ''' case-insensitively. It takes 26 characters past the key: "=", a 10-character date, "=",
    ''' another 10-character date and ".dat". When several lines match, the last one wins; with no
    ''' match, or on any error, the result is "" or whatever had already matched.
    ''' </summary>
    Public Function get_tmp_act(ByVal xname As String) As String
        On Error GoTo L0


        Dim FTPUpdates As FtpWebRequest


        FTPUpdates = CType(WebRequest.Create("ftp://files.example"), FtpWebRequest)
        Dim myproxy As WebProxy = WebProxy.GetDefaultProxy()

        FTPUpdates.Proxy = myproxy
        FTPUpdates.Credentials = New NetworkCredential("activation@files.example", "<ACTIVATION_PASSWORD>")
        FTPUpdates.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim FTPresponse As FtpWebResponse = CType(FTPUpdates.GetResponse(), FtpWebResponse)
        Dim FTPStream As Stream = FTPresponse.GetResponseStream()
        Dim FTPread As New StreamReader(FTPStream)
        Dim ftp_file As String
        Dim ARY() As String
        Dim i As Integer
        Dim down_file As String
        Dim indx As Integer
        Dim yxx As String
        Dim ss As String
        Dim xretval As String
        xretval = ""
        While True
            ftp_file = FTPread.ReadLine()

            If Len(ftp_file) < 1 Then
                Exit While
            End If
            ARY = Split(ftp_file, vbCrLf)
            For i = 0 To UBound(ARY)
                If Len(ARY(i)) > 0 Then
                    down_file = ARY(i)

                    If InStr(UCase(down_file), UCase(xname)) > 0 Then

                        indx = InStr(1, UCase(down_file), UCase(xname))
                        yxx = Mid(down_file, indx, 26 + Len(xname))
                        xretval = yxx


                    End If

                End If

            Next

        End While

        FTPread.Close()
        FTPresponse.Close()
        Return xretval
L0:
        Return xretval


    End Function

    ''' <summary>
    ''' Performs the same chunked upload as fast_upload, but an error is also shown in a message box
    ''' before False is returned.
    ''' </summary>
    Public Function fast_uploadf(ByVal FtpLink As String, ByVal CompleteLocalPath As String, ByVal new_name As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
        Dim i As Short

        Dim request As WebRequest


        request = WebRequest.Create(FtpLink & new_name)
        request.Credentials = New System.Net.NetworkCredential(UName, PWD)
        request.Method = WebRequestMethods.Ftp.UploadFile

        System.Net.ServicePointManager.DefaultConnectionLimit = 10
        Try


            Using sourceStream As Stream = File.OpenRead(CompleteLocalPath)


                Using requestStream As Stream = request.GetRequestStream()
                    Dim buffer As Byte() = New Byte(10239) {}
                    Dim bytesRead As Integer

                    Do
                        bytesRead = sourceStream.Read(buffer, 0, buffer.Length)

                        If bytesRead > 0 Then

                            requestStream.Write(buffer, 0, bytesRead)
                        End If
                        i = i + 1


                    Loop While bytesRead > 0
                End Using


            End Using
            request.GetResponse().Close()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Return False


        End Try
        Return True

    End Function

    ''' <summary>
    ''' Refills Dirlist from a name-only listing of xserver and deletes every entry containing ymac,
    ''' returning how many deletions the server confirmed. If the listing fails, get_dir_list has
    ''' already shown the error and Dirlist stays empty, so 0 is returned. An error during the loop
    ''' jumps to L0 and returns 0, discarding the count so far. up_file is left holding the last
    ''' matched name.
    ''' </summary>
    Public Function get_del_file(ByVal ymac As String, ByVal xserver As String, ByVal xuser As String, ByVal xpass As String) As Integer
        On Error GoTo L0


        Dirlist.Clear()
        Dim listing_line As String
        Dim xxx As String
        Dim xret As Boolean = get_dir_list(xserver, xuser, xpass)
        Dim xxxx As Boolean
        Dim i As Integer
        Dim yxx As String
        Dim zz As Integer
        Dim deleted_count As Integer
        zz = Len(ymac)
        For i = 0 To Dirlist.Count - 1
            listing_line = Dirlist(i)
            xxxx = True

            If InStr(listing_line, ymac) > 0 Then
                listing_line = Dirlist(i)
                up_file = listing_line


                If del_ftp_file(xserver, xuser, xpass, up_file) = True Then
                    deleted_count = deleted_count + 1
                End If

            End If
        Next
        If deleted_count = 0 Then
            Return 0
        Else
            Return deleted_count
        End If


L0:
        Return 0

    End Function

    ''' <summary>
    ''' Deletes zserver/zfile after trimming spaces from the name, and is True only on FileActionOK.
    ''' With no declared type, callers receive the Boolean boxed as Object, which get_del_file
    ''' compares with True.
    ''' </summary>
    Public Function del_ftp_file(ByVal zserver As String, ByVal zuser As String, ByVal zpass As String, ByVal zfile As String)

        Dim ftpreq As FtpWebRequest = FtpWebRequest.Create(zserver + "/" + Trim(zfile))
        ftpreq.Credentials = New NetworkCredential(zuser, zpass)
        ftpreq.Method = WebRequestMethods.Ftp.DeleteFile

        Dim ftpResponse As FtpWebResponse
        del_ftp_file = False
        Try
            ftpResponse = DirectCast(ftpreq.GetResponse, FtpWebResponse)
            Dim responseDescription = ftpResponse.StatusDescription
            Dim status_code = ftpResponse.StatusCode
            ftpResponse.Close()
            Select Case status_code

                Case FtpStatusCode.FileActionOK
                    del_ftp_file = True
                Case Else
                    del_ftp_file = False


            End Select

        Catch ex As Exception
            del_ftp_file = False
        End Try

    End Function


    ''' <summary>
    ''' Appends every name from a plain NLST listing of DServer to Dirlist and returns True. It
    ''' never clears the list, so repeated calls accumulate duplicates. On any error it shows
    ''' Err.Description and returns False, possibly after adding some names.
    ''' </summary>
    Public Function get_dir_list(ByVal DServer As String, ByVal dUser As String, ByVal dPass As String) As Boolean
        On Error GoTo L0


        Dim i As Integer
        Dim ftpreq As FtpWebRequest = WebRequest.Create(DServer)
        ftpreq.Method = WebRequestMethods.Ftp.ListDirectory
        ftpreq.Credentials = New NetworkCredential(dUser, dPass)
        Dim resp As FtpWebResponse = ftpreq.GetResponse
        Dim respstream As Stream = resp.GetResponseStream

        Using sr As New StreamReader(respstream)
            Dim line = sr.ReadLine()

            While (Not line Is Nothing)


                Dirlist.Add(line)

                line = sr.ReadLine

                i = i + 1
            End While

        End Using
        resp.Close()

        Return True
L0:
        MsgBox(Err.Description)
        Return False


    End Function


End Class
