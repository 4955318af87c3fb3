Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports System.Net
''' <summary>
''' Groups FTP helpers (upload, directory listing, download) with Crystal Reports printing routines.
''' Several methods pass data through shared variables instead of parameters or return values:
''' up_file, xu_date, xdata_f, ReportFile, PrintPath and xresult. A caller must therefore read or
''' set those variables around these calls.
''' </summary>
Public Class FtpAndPrintHelper
    ''' <summary>
    ''' Reads the whole local file into memory, then writes it to the FTP request stream in one
    ''' piece. Username and password default to empty strings when omitted. No handler is present,
    ''' so any failure in opening the file, connecting or uploading reaches the caller as an
    ''' exception.
    ''' </summary>
    Sub uploadFileUsingFTP(ByVal CompleteFTPPath As String, ByVal CompleteLocalPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")

        ' The WebRequest returned here is assigned to an FtpWebRequest, so CompleteFTPPath must
        ' use the ftp scheme. Any other scheme produces a different request type, and the
        ' conversion fails.
        Dim ftpRequest As System.Net.FtpWebRequest = WebRequest.Create(CompleteFTPPath)

        ftpRequest.Method = WebRequestMethods.Ftp.UploadFile

        ftpRequest.Credentials = New Net.NetworkCredential(UName, PWD)

        Dim fls As FileStream = File.OpenRead(CompleteLocalPath)

        ' An upper bound of Length - 1 sizes the array to exactly the file length. For example, a
        ' 1024-byte file gets indices 0 to 1023. A zero-length file gives an upper bound of -1,
        ' which is an empty array, so zero bytes are uploaded.
        Dim buffer(fls.Length - 1) As Byte

        fls.Read(buffer, 0, buffer.Length)

        ' The local file is closed before the network stream is opened, so it is not held open for
        ' the duration of the transfer.
        fls.Close()

        fls = Nothing

        ' Opening the request stream is the point where the FTP connection and login actually take
        ' place, so credential or path errors surface here.
        Dim sm As Stream = ftpRequest.GetRequestStream

        sm.Write(buffer, 0, buffer.Length)

        sm.Close()
        ' Fetching the response makes the request finish the upload command. Closing the response
        ' releases the connection.
        ftpRequest.GetResponse().Close()

        ftpRequest = Nothing

    End Sub

    ''' <summary>
    ''' Lists the update directory on a fixed server and keeps the newest entry that contains the
    ''' text yt, judging by a date stamp written right after yt. It then compares that date with the
    ''' one stored locally in Update&lt;prg&gt;.TAM under path. If the server copy is newer, it
    ''' returns the matched listing text. Otherwise it returns that text prefixed with "XXX". The
    ''' newest server date is also left in xu_date and the matched text in up_file.
    ''' </summary>
    Public Function get_update(ByVal yt As String, ByVal path As String, ByVal prg As Integer) As String
        ' On any error (network, date parsing, local file access), control jumps to error_. The
        ' result there is "XXX" plus whatever up_file held at that moment, the same shape as the
        ' "not newer" result.
        On Error GoTo error_
        Dim File_str As String() 'We store each file detail in this array
        Dim yfild As String 'As we read each line, we store the resulting file in this string
        Dim listing_line As String
        Dim repcd As Integer
        Dim ylen, yt_l As Integer
        ' Cleared first so a result from an earlier call is never reported. This also gives the
        ' error path an empty base if the failure happens before any match.
        up_file = ""
        Dim reqFTP As FtpWebRequest
        reqFTP = CType(FtpWebRequest.Create("ftp://updates.example"), FtpWebRequest)
        reqFTP.Credentials = New NetworkCredential("update@updates.example", My.Settings.UpdatePassword)
        ' A detailed listing returns one text line per directory entry, which the loop below reads
        ' one line at a time.
        reqFTP.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim yres_dt As FtpWebResponse
        yres_dt = reqFTP.GetResponse()
        Dim ys_str As Stream
        ys_str = yres_dt.GetResponseStream()
        Dim stReader As New StreamReader(ys_str)
        Dim update_day, umnt, uyer As Integer
        Dim update_minute, update_hour, xsec As Integer
        Dim fdat As Date
        Dim xtim As DateTime
        Dim yfle_dt As String

        ' The length of yt is the offset at which the date fields start inside each matched entry.
        ylen = Len(yt)

        Dim ydte As DateTime
        ' Acts as a floor: only entries dated after 1 January 2004 can be selected. If none
        ' qualifies, ydte keeps this value and up_file stays empty.
        ydte = #1/1/2004#

        Dim myDate As Date
        'Loop and read each line from the server response stream

        Do
            ' ReadLine returns Nothing at the end of the stream, and Len of Nothing is 0. The loop
            ' therefore stops at the end of the listing or at the first blank line, whichever
            ' comes first.
            yfild = stReader.ReadLine()
            If Len(yfild) < 1 Then
                Exit Do
            End If
            ' ReadLine already removes line endings, so this split normally yields a single
            ' element. The inner loop still handles several.
            File_str = Split(yfild, vbCrLf)

            For repcd = 0 To UBound(File_str)
                If Len(File_str(repcd)) > 0 Then
                    listing_line = File_str(repcd)
                    ' Max update date
                    If InStr(listing_line, yt) > 0 Then
                        ' InStr is 1-based. A positive value is the position where yt first starts
                        ' in the line.
                        yt_l = InStr(1, listing_line, yt)
                        ' Takes yt plus the 28 characters after it. This substring is both what is
                        ' parsed and what is kept as up_file. The offsets below expect YYYY, MM,
                        ' DD, HH and MM right after yt, each separated by one character. For
                        ' example, with yt "App_" (ylen 4) and "App_2021-03-15-08-45", the fields
                        ' are year 2021 at position 5, month 03 at 10, day 15 at 13, hour 08 at 16
                        ' and minute 45 at 19.
                        yfle_dt = Mid(listing_line, yt_l, 28 + ylen)
                        ' CInt raises an error on non-numeric text. Here that jumps to error_ and
                        ' abandons the rest of the listing.
                        uyer = CInt(Mid$(Trim(yfle_dt), ylen + 1, 4))
                        umnt = CInt(Mid$(Trim(yfle_dt), ylen + 6, 2))

                        update_day = CInt(Mid$(Trim(yfle_dt), ylen + 9, 2))
                        update_hour = CInt(Mid$(Trim(yfle_dt), ylen + 12, 2))
                        update_minute = CInt(Mid$(Trim(yfle_dt), ylen + 15, 2))

                        ' xsec is never assigned, so seconds are always 0. The resulting timestamp
                        ' has minute precision.
                        fdat = DateSerial(uyer, umnt, update_day)
                        xtim = TimeSerial(update_hour, update_minute, xsec)
                        ' The date and time are combined through their text forms and parsed back
                        ' with CDate, which uses the current culture's date and time formats.
                        myDate = CDate(fdat & " " & xtim)

                        ' Because the comparison is strict, when two entries carry the same
                        ' timestamp the one listed first is kept.
                        If myDate > ydte Then
                            ydte = myDate
                            up_file = yfle_dt
                        End If
                    End If
                End If
            Next
        Loop
        ' Publishes the newest server timestamp found, or the 2004 floor when nothing matched.
        xu_date = ydte


        Dim WORK_DIR As String
        Dim file_no As Integer
        Dim my_d As my_date
        WORK_DIR = path
        ' Ensures a trailing backslash so the file name can be appended directly; for example,
        ' C:\App becomes C:\App\.
        If Microsoft.VisualBasic.Right(WORK_DIR, 1) <> "\" Then
            WORK_DIR = Trim(WORK_DIR & "\")
        End If
        WORK_DIR = WORK_DIR

        ' FreeFile supplies an unused file number for the legacy FileOpen, FileGet and FileClose
        ' calls.
        file_no = FreeFile()

        Dim x_udat As Date
        ' Dir returns an empty string when the file does not exist. In that case x_udat keeps the
        ' default Date value (year 1). Any server date, including the 2004 floor, is later than
        ' that, so up_file is returned without the prefix, even when it is empty.
        If Dir(WORK_DIR & "Update" & Trim(Str(prg)) & ".TAM") = "" Then

        Else
            ' Random mode with a record length of Len(my_d) lets FileGet read record 1 directly as
            ' a my_date structure. Its Value field holds the locally stored date.
            FileOpen(file_no, WORK_DIR + "Update" & Trim(Str(prg)) & ".TAM", OpenMode.Random, , , Len(my_d))

            FileGet(file_no, my_d, 1)

            x_udat = my_d.Value

            FileClose(file_no)

        End If
        ' Example: a local date of 10 March 2021 against a server date of 15 March 2021 08:45
        ' returns the matched text unchanged. Equal dates, or an older server date, return it with
        ' the "XXX" prefix.
        If xu_date > x_udat Then
            get_update = up_file
        Else
            get_update = "XXX" & up_file

        End If

        stReader.Close()
        yres_dt.Close()
        Exit Function
error_:
        get_update = "XXX" & up_file
    End Function
    ''' <summary>
    ''' Downloads the file named xsec_f from the fixed update server with the given credentials and
    ''' saves it as down_p &amp; xsec_f. down_p is joined by plain concatenation, so it must already
    ''' end with a path separator. Any exception gives False; success gives True.
    ''' </summary>
    Public Function down_sec(ByVal xsec_f As String, ByVal down_p As String, ByVal yuser As String, ByVal ypass As String) As Boolean
        Dim arrDown() As Byte
        Dim dloadrq As Net.WebClient
        dloadrq = New Net.WebClient
        dloadrq.Credentials = New Net.NetworkCredential(yuser, ypass)
        Try
            ' DownloadData holds the whole file in memory before anything is written. A failed
            ' download therefore creates no local file.
            arrDown = dloadrq.DownloadData("ftp://updates.example/" & xsec_f)
            Dim wFil As IO.FileStream
            ' File.Create replaces an existing file of the same name, so a previous copy is
            ' overwritten.
            wFil = IO.File.Create(down_p & xsec_f)
            wFil.Write(arrDown, 0, arrDown.Length)
            wFil.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Same as down_sec, except the server part of the address comes from xsvr. The address is
    ''' xsvr, a slash and xsec_f, so xsvr should not end with a slash; if it does, the separator is
    ''' doubled.
    ''' </summary>
    Public Function down_file(ByVal xsvr As String, ByVal xsec_f As String, ByVal down_p As String, ByVal yuser As String, ByVal ypass As String) As Boolean

        Dim dloadrq As Net.WebClient
        dloadrq = New Net.WebClient
        dloadrq.Credentials = New Net.NetworkCredential(yuser, ypass)

        Try
            Dim arrDown() As Byte
            arrDown = dloadrq.DownloadData(xsvr & "/" & xsec_f)
            Dim wFil As IO.FileStream
            wFil = IO.File.Create(down_p & xsec_f)
            wFil.Write(arrDown, 0, arrDown.Length)
            wFil.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same download-and-save steps as down_file, with the parameters ordered file, local folder,
    ''' server, user, password.
    ''' </summary>
    Public Function down_updl(ByVal xsec_f As String, ByVal down_p As String, ByVal xserver As String, ByVal xuser_n As String, ByVal xpass As String) As Boolean
        Dim arrDown() As Byte
        Dim dloadrq As Net.WebClient
        dloadrq = New Net.WebClient
        dloadrq.Credentials = New Net.NetworkCredential(xuser_n, xpass)
        Try
            arrDown = dloadrq.DownloadData(xserver & "/" & xsec_f)
            Dim wFil As IO.FileStream
            wFil = IO.File.Create(down_p & xsec_f)
            wFil.Write(arrDown, 0, arrDown.Length)
            wFil.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Same steps as down_sec, but both the server and the credentials are fixed. The password
    ''' comes from the application settings, so callers pass only the file name and the local
    ''' folder.
    ''' </summary>
    Public Function down_upd(ByVal xsec_f As String, ByVal down_p As String) As Boolean
        Dim arrDown() As Byte
        Dim dloadrq As Net.WebClient
        dloadrq = New Net.WebClient
        dloadrq.Credentials = New Net.NetworkCredential("update@updates.example", My.Settings.UpdateDownPassword)
        Try
            arrDown = dloadrq.DownloadData("ftp://updates.example/" & xsec_f)
            Dim wFil As IO.FileStream
            wFil = IO.File.Create(down_p & xsec_f)
            wFil.Write(arrDown, 0, arrDown.Length)
            wFil.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Hands the report path and the data string to prn_view only through the shared variables
    ''' ReportFile and xdata_f, which are set before the modal dialog opens. The method returns
    ''' after the dialog closes and sets no return value.
    ''' </summary>
    Public Function sec_p(ByVal rep_fil As String, ByVal xdata As String)
        Dim pvi As New prn_view
        xdata_f = xdata
        ReportFile = rep_fil
        pvi.ShowDialog()
    End Function

    ''' <summary>
    ''' Puts the target folder in PrintPath and the file text in up_file, then shows downForm
    ''' modally. The returned value is whatever xresult holds once that dialog has closed.
    ''' </summary>
    Public Function down_updatep(ByVal xup_f As String, ByVal down_p As String) As Boolean
        Dim download_form As New downForm
        PrintPath = down_p
        up_file = xup_f
        download_form.ShowDialog()
        Return xresult
    End Function

    ''' <summary>
    ''' Shows PrintForm modally and returns True whatever happens in the form.
    ''' </summary>
    Public Function prn_ph() As Boolean
        Dim pvi As New PrintForm
        pvi.ShowDialog()
        Return True
    End Function


    ''' <summary>
    ''' Loads the report file, points every table at database db_name as user "sa" with the given
    ''' password, and sets the top margin. It then asks for a printer through PrintForm's print
    ''' dialog and prints only if the user confirms. Cancelling prints nothing.
    ''' </summary>
    Function print_bar1(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal xpass As String) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        ' Only the database name, user and password are filled in; the same object is then applied
        ' to every table below.
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = xpass
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        ' Log-on data is applied table by table before printing, because each table keeps its own
        ' connection settings.
        For Each aTable In rptobj.Database.Tables
            ' Starts from the table's existing LogOnInfo so that only its connection part is
            ' replaced.
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        ' A new PageMargins has all four margins at zero, and only the top margin is then set.
        ' Crystal Reports measures margins in twips, 1440 per inch, so a top_m of 720 gives half
        ' an inch.
        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)
        ' The form is created only to reach its PrintDialog1. The form itself is never shown.
        Dim pvi As New PrintForm
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            ' The chosen printer, copy count and page range are passed on, with collation off.
            ' When the dialog's "all pages" option leaves FromPage and ToPage at 0, a 0 to 0 range
            ' makes Crystal print every page.
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function
    ''' <summary>
    ''' Performs the same steps as print_bar1, with the password parameter named passw.
    ''' </summary>
    Function print_bar1W(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal passw As String) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = passw
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)
        Dim pvi As New PrintForm
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function

    ''' <summary>
    ''' Like print_bar1, but it also sets the report parameter xuser to yuser. It then prints one
    ''' copy of all pages straight to the printer saved in the report, without showing a dialog.
    ''' </summary>
    Function print_bar1Z(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal passw As String, ByVal yuser As Integer) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = passw
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)

        Dim valsr As New ParameterValues
        Dim valv As New ParameterDiscreteValue

        valv.Value = yuser
        valsr.Add(valv)
        ' The report must define a parameter named xuser. Otherwise the lookup fails and the error
        ' reaches the caller before anything prints.
        rptobj.DataDefinition.ParameterFields("xuser").ApplyCurrentValues(valsr)


        Dim pvi As New PrintForm
        ' One copy, uncollated, with a 0 to 0 range, which means all pages. No PrinterName is set,
        ' so the report's own printer is used.
        rptobj.PrintToPrinter(1, False, 0, 0)

    End Function
    ''' <summary>
    ''' Performs the same steps as print_bar1W: log-on, top margin only, then print through the
    ''' dialog.
    ''' </summary>
    Function print_bar2W(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal passw As String) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = passw
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)
        Dim pvi As New PrintForm
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function
    ''' <summary>
    ''' Like print_bar1, plus a left margin and a font for the report object named f11. The font
    ''' uses the face xfont at xfont_s points.
    ''' </summary>
    Function print_bar3N(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal left_m As Short, ByVal xfont As String, ByVal xfont_s As Short, ByVal xpass As String) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = xpass
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        pageMarginsinfo.leftMargin = left_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)

        Dim oField As CrystalDecisions.CrystalReports.Engine.FieldObject
        ' The object named f11 must exist and be a field object. A missing name or another object
        ' type raises an error here, with no handler.
        oField = rptobj.ReportDefinition.ReportObjects.Item("f11")
        ' FontStyle.Regular replaces any bold or italic styling the field had in the report
        ' design.
        oField.ApplyFont(New Font(xfont, xfont_s, FontStyle.Regular))
        Dim pvi As New PrintForm
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function
    ''' <summary>
    ''' Like print_bar3N, but it also restyles the object f61 and writes progress text to the log.
    ''' From the font step onward, errors are ignored, so a report lacking f11 or f61 still reaches
    ''' the print dialog.
    ''' </summary>
    Function print_bar1N(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal left_m As Short, ByVal xfont As String, ByVal xfont_s As Short, ByVal xpass As String) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        ' Connect to SQL DB
        write_log("welmezo fun  --- " & db_name)
        write_log("welmezo fun  --- " & repo_file)
        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = xpass
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        pageMarginsinfo.leftMargin = left_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)

        Dim oField As CrystalDecisions.CrystalReports.Engine.FieldObject
        ' From here to the end, every failing statement is skipped and execution continues with
        ' the next one. This also covers the dialog and the print call.
        On Error Resume Next
        oField = rptobj.ReportDefinition.ReportObjects.Item("f11")
        oField.ApplyFont(New Font(xfont, xfont_s, FontStyle.Regular))

        'c10 
        oField = rptobj.ReportDefinition.ReportObjects.Item("f61")
        oField.ApplyFont(New Font(xfont, xfont_s, FontStyle.Regular))
        ' Err.Description holds the text of the most recent ignored error, or an empty string if
        ' none occurred, so the log line is written either way.
        write_log("welmezo fun  --- " & Err.Description)
        Dim pvi As New PrintForm
        write_log("welmezo fun  --- " & Err.Description)
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If
        Exit Function
error_:
        write_log("welmezo fun  --- " & Err.Description)
    End Function
    ''' <summary>
    ''' Like print_bar3N, but without margin parameters: the margins are reset rather than taken
    ''' from the caller.
    ''' </summary>
    Function print_bar1NW(ByVal db_name As String, ByVal repo_file As String, ByVal xfont As String, ByVal xfont_s As Short, ByVal xpass As String) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = xpass
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        ' Passing Nothing for the PageMargins structure gives its default value, so all four
        ' margins are zero.
        rptobj.PrintOptions.ApplyPageMargins(Nothing)

        Dim oField As CrystalDecisions.CrystalReports.Engine.FieldObject
        oField = rptobj.ReportDefinition.ReportObjects.Item("f11")
        oField.ApplyFont(New Font(xfont, xfont_s, FontStyle.Regular))
        Dim pvi As New PrintForm
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function
    ''' <summary>
    ''' Prints the report with separate font settings for four groups of objects. f11 and f61 use
    ''' xfont, always regular. f41 and f91 use Lfont with style L_st. f21 and f71 use Nfont with
    ''' style N_st. f51, f31, c11, f81, f311 and f321 use Pfont with style P_st. Each lookup sits in
    ''' its own Try, so a missing or wrongly typed object skips only that step, and the print dialog
    ''' is still reached.
    ''' </summary>
    Function print_bar1Nn(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal left_m As Short, ByVal xfont As String, ByVal xfont_s As Short, ByVal xpass As String, ByVal Lfont As String, ByVal Lfont_s As Short, ByVal L_st As Short, ByVal Nfont As String, ByVal Nfont_s As Short, ByVal N_st As Short, ByVal Pfont As String, ByVal Pfont_s As Short, ByVal P_st As Short) As Boolean
        Dim rptobj As New ReportDocument
        write_log("welmezo fun  --- " & 1)
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = xpass
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        pageMarginsinfo.leftMargin = left_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)
        ' xst is set only when a style code is 0 (regular) or 1 (bold). Any other code keeps the
        ' previous value. The first group starts at the default, Regular, and later groups inherit
        ' from the group before. For example, L_st 1 followed by N_st 5 prints the f21 and f71
        ' objects bold.
        Dim xst As System.Drawing.FontStyle
        Dim oField As CrystalDecisions.CrystalReports.Engine.FieldObject
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f11")
            oField.ApplyFont(New Font(xfont, xfont_s, FontStyle.Regular))
        Catch ex As Exception

        End Try

        'c10 
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f61")
            oField.ApplyFont(New Font(xfont, xfont_s, FontStyle.Regular))
            write_log("welmezo fun  --- " & Err.Description)
        Catch ex As Exception

        End Try

        'lbl
        If L_st = 0 Then
            xst = FontStyle.Regular
        ElseIf L_st = 1 Then
            xst = FontStyle.Bold
        End If
        ' f41 and f91 share one Try, so if f41 fails, f91 is not restyled either.
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f41")
            oField.ApplyFont(New Font(Lfont, Lfont_s, xst))

            'c20
            oField = rptobj.ReportDefinition.ReportObjects.Item("f91")
            oField.ApplyFont(New Font(Lfont, Lfont_s, xst))
        Catch ex As Exception
            write_log("welmezo fun  --- " & Err.Description)
        End Try

        'no

        If N_st = 0 Then
            xst = FontStyle.Regular
        ElseIf N_st = 1 Then
            xst = FontStyle.Bold
        End If
        write_log("welmezo fun  --- " & 2)
        Try
            'n
            oField = rptobj.ReportDefinition.ReportObjects.Item("f21")
            oField.ApplyFont(New Font(Nfont, Nfont_s, xst))
        Catch ex As Exception
            write_log("welmezo fun  --- " & Err.Description)
        End Try
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f71")
            oField.ApplyFont(New Font(Nfont, Nfont_s, xst))
        Catch ex As Exception
            write_log("welmezo fun  --- " & Err.Description)
        End Try

        If P_st = 0 Then
            xst = FontStyle.Regular
        ElseIf P_st = 1 Then
            xst = FontStyle.Bold
        End If

        'p
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f51")
            oField.ApplyFont(New Font(Pfont, Pfont_s, xst))
        Catch ex As Exception
            write_log("welmezo fun  --- " & Err.Description)
        End Try
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f31")
            oField.ApplyFont(New Font(Pfont, Pfont_s, xst))
        Catch ex As Exception
            write_log("welmezo fun  --- " & Err.Description)
        End Try

        ' c11 is the only object in the P group whose failure is not logged.
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("c11")
            oField.ApplyFont(New Font(Pfont, Pfont_s, xst))
        Catch ex As Exception

        End Try
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f81")
            oField.ApplyFont(New Font(Pfont, Pfont_s, xst))
        Catch ex As Exception
            write_log("welmezo fun  --- " & Err.Description)
        End Try

        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f311")
            oField.ApplyFont(New Font(Pfont, Pfont_s, xst))
        Catch ex As Exception
            write_log("welmezo fun  --- " & Err.Description)
        End Try
        Try
            oField = rptobj.ReportDefinition.ReportObjects.Item("f321")
            oField.ApplyFont(New Font(Pfont, Pfont_s, xst))
        Catch ex As Exception
            write_log("welmezo fun  --- " & Err.Description)
        End Try


234:
        ' Reached whether or not the font steps succeeded. The numbered log lines mark the
        ' progress through dialog and printing.
        Dim pvi As New PrintForm
        write_log("welmezo fun  --- " & 4)
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            write_log("welmezo fun  --- " & 5)
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
            write_log("welmezo fun  --- " & 6)
        End If

    End Function
    ''' <summary>
    ''' Performs the same steps as print_bar3N, with extra log lines for the database, the report
    ''' path and the connection's ServerName.
    ''' </summary>
    Function print_bar2N(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal left_m As Short, ByVal xfont As String, ByVal xfont_s As Short, ByVal xpass As String) As Boolean
        Dim rptobj As New ReportDocument
        write_log("welmezo fun  --- " & "22 ")
        rptobj.Load(repo_file)
        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo
        write_log("welmezo fun  --- " & db_name)
        write_log("welmezo fun  --- " & repo_file)

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = xpass
            ' ServerName is logged as it stands on the new ConnectionInfo, since it is not
            ' assigned in this block.
            write_log("welmezo fun  --- " & .ServerName)
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        pageMarginsinfo.leftMargin = left_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)

        Dim oField As CrystalDecisions.CrystalReports.Engine.FieldObject
        write_log("welmezo fun  --- " & "1 1" & db_name)
        oField = rptobj.ReportDefinition.ReportObjects.Item("f11")
        oField.ApplyFont(New Font(xfont, xfont_s, FontStyle.Regular))
        Dim pvi As New PrintForm
        write_log("welmezo fun  --- " & "22 " & db_name)
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function
    ''' <summary>
    ''' Like print_bar1 with a left margin added. The "sa" password comes from the application
    ''' settings instead of a parameter.
    ''' </summary>
    Function print_bar2(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal left_m As Short) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = My.Settings.SaPassword
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        pageMarginsinfo.leftMargin = left_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)
        Dim pvi As New PrintForm
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function
    ''' <summary>
    ''' Sets the log-on and top margin, shrinks the report section named section3, then prints
    ''' through the dialog. fsize is not used in this method.
    ''' </summary>
    Function print_bar12(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short, ByVal fsize As Short, ByVal xpass As String) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            .DatabaseName = Trim(db_name)
            .UserID = "sa"
            .Password = xpass
        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        pageMarginsinfo.topMargin = top_m
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)

        Dim report_section As Section
        report_section = rptobj.ReportDefinition.Sections.Item("section3")
        ' Section heights are in twips, so 10 is about 1/144 inch, which leaves the section almost
        ' no vertical space. A report without a section named section3 raises an error here.
        report_section.Height = 10

        Dim oField As CrystalDecisions.CrystalReports.Engine.TextObject
        ' The object f11 is read as a text object but not changed. The lookup still requires it to
        ' exist and be of that type, or the method fails before the dialog.
        oField = rptobj.ReportDefinition.ReportObjects.Item("f11")
        Dim pvi As New PrintForm
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function

    ''' <summary>
    ''' Works like get_update but lists the Updates folder on a server named in the application
    ''' settings. It has no error handler: a failed connection, listing or date parse reaches the
    ''' caller as an exception instead of an "XXX" result.
    ''' </summary>
    Public Function get_updateL(ByVal yt As String, ByVal path As String, ByVal prg As Integer) As String
        Dim File_str As String() 'We store each file detail in this array
        Dim yfild As String 'As we read each line, we store the resulting file in this string
        Dim listing_line As String
        Dim repcd As Integer
        Dim ylen, yt_l As Integer
        up_file = ""
        Dim reqFTP As FtpWebRequest
        reqFTP = CType(FtpWebRequest.Create("ftp://" & My.Settings.UpdateLServer & "/Updates"), FtpWebRequest)
        reqFTP.Credentials = New NetworkCredential("backup@lan-server.example", My.Settings.UpdateLPassword)
        reqFTP.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim yres_dt As FtpWebResponse
        yres_dt = reqFTP.GetResponse()
        Dim ys_str As Stream
        ys_str = yres_dt.GetResponseStream()
        Dim stReader As New StreamReader(ys_str)
        Dim update_day, umnt, uyer As Integer
        Dim update_minute, update_hour, xsec As Integer
        Dim fdat As Date
        Dim xtim As DateTime
        Dim yfle_dt As String

        ylen = Len(yt)

        Dim ydte As DateTime
        ydte = #1/1/2004#

        Dim myDate As Date
        'Loop and read each line from the server response stream

        Do
            yfild = stReader.ReadLine()
            If Len(yfild) < 1 Then
                Exit Do
            End If
            File_str = Split(yfild, vbCrLf)

            For repcd = 0 To UBound(File_str)
                If Len(File_str(repcd)) > 0 Then
                    listing_line = File_str(repcd)
                    ' Max update date
                    If InStr(listing_line, yt) > 0 Then
                        yt_l = InStr(1, listing_line, yt)
                        yfle_dt = Mid(listing_line, yt_l, 28 + ylen)
                        uyer = CInt(Mid$(Trim(yfle_dt), ylen + 1, 4))
                        umnt = CInt(Mid$(Trim(yfle_dt), ylen + 6, 2))

                        update_day = CInt(Mid$(Trim(yfle_dt), ylen + 9, 2))
                        update_hour = CInt(Mid$(Trim(yfle_dt), ylen + 12, 2))
                        update_minute = CInt(Mid$(Trim(yfle_dt), ylen + 15, 2))

                        fdat = DateSerial(uyer, umnt, update_day)
                        xtim = TimeSerial(update_hour, update_minute, xsec)
                        ' The explicit CStr calls give the same culture-dependent text as the
                        ' implicit conversion in get_update.
                        myDate = CDate(CStr(fdat) & " " & CStr(xtim))

                        If myDate > ydte Then
                            ydte = myDate
                            up_file = yfle_dt
                        End If
                    End If
                End If
            Next
        Loop
        xu_date = ydte


        Dim WORK_DIR As String
        Dim file_no As Integer
        Dim my_d As my_date
        WORK_DIR = path
        If Microsoft.VisualBasic.Right(WORK_DIR, 1) <> "\" Then
            WORK_DIR = Trim(WORK_DIR & "\")
        End If
        WORK_DIR = WORK_DIR

        file_no = FreeFile()

        Dim x_udat As Date
        If Dir(WORK_DIR & "Update" & Trim(Str(prg)) & ".TAM") = "" Then

        Else
            FileOpen(file_no, WORK_DIR + "Update" & Trim(Str(prg)) & ".TAM", OpenMode.Random, , , Len(my_d))

            FileGet(file_no, my_d, 1)

            x_udat = my_d.Value

            FileClose(file_no)

        End If
        ' Same rule as in get_update. A missing Update<prg>.TAM leaves x_udat at year 1, so the
        ' unprefixed up_file is returned.
        If xu_date > x_udat Then
            get_updateL = up_file
        Else
            get_updateL = "XXX" & up_file

        End If

        stReader.Close()
        yres_dt.Close()
    End Function
    ''' <summary>
    ''' Lists the directory at xsvr with the given credentials. Returns True as soon as a listing
    ''' line contains xfile, and False if the listing ends first.
    ''' </summary>
    Public Function get_file(ByVal xsvr As String, ByVal xuser As String, ByVal xpass As String, ByVal yt As String, ByVal path As String, ByVal xfile As String) As Boolean
        Dim File_str As String() 'We store each file detail in this array
        Dim yfild As String 'As we read each line, we store the resulting file in this string
        Dim listing_line As String
        Dim repcd As Integer
        Dim ylen, yt_l As Integer
        up_file = ""
        Dim reqFTP As FtpWebRequest
        reqFTP = CType(FtpWebRequest.Create(xsvr), FtpWebRequest)
        reqFTP.Credentials = New NetworkCredential(xuser, xpass)
        reqFTP.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim yres_dt As FtpWebResponse
        yres_dt = reqFTP.GetResponse()
        Dim ys_str As Stream
        ys_str = yres_dt.GetResponseStream()
        Dim stReader As New StreamReader(ys_str)
        Dim yfl_str As String

        yfl_str = yt
        ylen = Len(xfile)

        Dim ydte As DateTime
        ydte = #1/1/2004#

        ' Stays False for an empty listing, or when no line contains xfile before the stream ends
        ' or a blank line appears.
        get_file = False
        'Loop and read each line from the server response stream
        Dim file_name As String

        Do
            yfild = stReader.ReadLine()
            If Len(yfild) < 1 Then
                Exit Do
            End If
            File_str = Split(yfild, vbCrLf)

            For repcd = 0 To UBound(File_str)
                If Len(File_str(repcd)) > 0 Then
                    listing_line = File_str(repcd)
                    ' The match is case-sensitive because InStr uses binary comparison by default.
                    yt_l = InStr(1, listing_line, xfile)
                    If yt_l > 0 Then
                        ' The substring starts where xfile was found and has xfile's length, so it
                        ' always equals xfile. Any line containing the name matches, for example
                        ' a.txt inside data.txt.bak.
                        file_name = Mid(listing_line, yt_l, ylen)
                        If file_name = xfile Then
                            get_file = True
                            ' Exit Do leaves both the For loop and the enclosing Do loop at once.
                            Exit Do
                        End If

                    End If
                End If
            Next
        Loop
        ' Reached both after a match and at the end of the listing, so the reader and the response
        ' are always closed on normal exit.
        stReader.Close()
        yres_dt.Close()

    End Function

    ''' <summary>
    ''' Uploads a local file and returns "ok" on success, or the exception message on failure. The
    ''' request is created before the Try, so an invalid URI raises an exception to the caller
    ''' instead of returning a message.
    ''' </summary>
    Public Function FtpUploadFile(ByVal filetoupload As String, ByVal ftpuri As String, ByVal ftpusername As String, ByVal ftppassword As String) As String
        ' create the request

        Dim request As FtpWebRequest = CType(WebRequest.Create(ftpuri), FtpWebRequest)
        Try
            ' set the timeout
            request.Timeout = 20000
            request.Method = WebRequestMethods.Ftp.UploadFile
            request.Credentials = New NetworkCredential(ftpusername, ftppassword)
            ' Passive mode makes the client open the data connection, which usually works through
            ' firewalls and NAT.
            request.UsePassive = True
            ' A missing or unreadable file raises here and is returned as its message, before any
            ' connection is made.
            Dim FileContents() As Byte = System.IO.File.ReadAllBytes(filetoupload)
            request.ContentLength = FileContents.Length

            ' Using disposes the stream even if Write throws; the exception then goes to the Catch
            ' below.
            Using dataStream As IO.Stream = request.GetRequestStream()
                dataStream.Write(FileContents, 0, FileContents.Length)
                dataStream.Close()
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
        Return "ok"

    End Function
    ''' <summary>
    ''' Prints through the dialog after setting only the database name on each table. It applies
    ''' all-zero margins, and top_m is not used.
    ''' </summary>
    Function print_sec(ByVal db_name As String, ByVal repo_file As String, ByVal top_m As Short) As Boolean
        Dim rptobj As New ReportDocument
        rptobj.Load(repo_file)

        Dim myTableLogOnInfos As New TableLogOnInfos
        Dim myTableLogOnInfo As New TableLogOnInfo
        Dim myConnectionInfo As New ConnectionInfo

        With myConnectionInfo
            ' User and password are left at the defaults of a new ConnectionInfo.
            .DatabaseName = Trim(db_name)

        End With

        Dim aTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each aTable In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next

        Dim pageMarginsinfo As New PageMargins
        rptobj.PrintOptions.ApplyPageMargins(pageMarginsinfo)
        Dim pvi As New PrintForm
        If pvi.PrintDialog1.ShowDialog = DialogResult.OK Then
            rptobj.PrintOptions.PrinterName = pvi.PrintDialog1.PrinterSettings.PrinterName
            rptobj.PrintToPrinter(pvi.PrintDialog1.PrinterSettings.Copies, False, pvi.PrintDialog1.PrinterSettings.FromPage, pvi.PrintDialog1.PrinterSettings.ToPage)
        End If

    End Function

End Class
