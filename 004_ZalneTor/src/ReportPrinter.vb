' Prepares data in a SQL Server database and prints Crystal Reports against it. Each print method
' first opens the ADO connection DatabaseConnection, which is not a local of these methods, and
' copies picture files named in the [print] table into binary columns. It then loads the given
' report file, points the table logons at the database, in some cases fills text objects, and
' prints to the printer picked in a PrintForm dialog. If the user cancels the dialog, nothing
' prints, but the database changes stay. print_qr stands apart: it writes a QR code for a string
' to a bitmap file.
Imports ADODB
Public Class ReportPrinter
    ''' <summary>
    ''' con is opened and closed only inside prn_pict. The field cmd is hidden there by a local of
    ''' the same name.
    ''' </summary>
    Dim con As SqlClient.SqlConnection
    Dim cmd As SqlClient.SqlCommand

    ''' <summary>
    ''' Rebuilds the image table from [print] and then prints repo_file. Each [print] row produces
    ''' one image row holding its f1 value and the bytes of the picture file named in its f13. Three
    ''' more rows with no f1 are added after that. db_name only sets the report's database name;
    ''' both loading connections use fixed settings.
    ''' </summary>
    Function prn_pict(ByVal db_name As String, ByVal repo_file As String) As Boolean
        Dim rec As New ADODB.Recordset
        Dim repo As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim tb As CrystalDecisions.CrystalReports.Engine.Table
        Dim tbli As New CrystalDecisions.Shared.TableLogOnInfo
        Dim tblis As New CrystalDecisions.Shared.TableLogOnInfos
        Dim ci As New CrystalDecisions.Shared.ConnectionInfo
        Dim pd As PrintForm
        Dim frm As Form1

        ' This SqlClient connection runs the parameterised inserts. The ADO connection opened next
        ' runs the delete and the read of [print].
        con = New SqlClient.SqlConnection("data source = dbserver.example\instance1;database=   clo_stk;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=sa")
        con.Open()


        DatabaseConnection = New ADODB.Connection
        DatabaseConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' A CommandTimeout of 0 lets ADO commands run without a time limit.
        DatabaseConnection.CommandTimeout = 0
        DatabaseConnection.Open("Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=sa;Initial Catalog= clo_stk;Data Source=dbserver.example\instance1")


        ' The table is emptied first, so repeated runs do not keep rows from earlier prints.
        DatabaseConnection.Execute("delete from image")
        rec.Open("select * from [print]", DatabaseConnection, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        frm = New Form1

        Dim strq As String = "INSERT INTO image VALUES(@f1,@photo)"
        Dim cmd As New SqlClient.SqlCommand(strq, con)
        Dim filepath1 As String
        Dim filepath As String
        Dim fs1 As System.IO.MemoryStream
        Dim imgg(), imgg1() As Byte
        Dim prm As SqlClient.SqlParameter
        Dim prm1 As SqlClient.SqlParameter

        Do While rec.EOF = False
            ' One command object serves every row, so the previous row's parameters must be
            ' cleared. Without this, @f1 and @photo would be added a second time.
            cmd.Parameters.Clear()
            filepath1 = rec.Fields("f1").Value
            cmd.Parameters.AddWithValue("@f1", filepath1)
            ' f13 holds a file path, trimmed of spaces. Image.FromFile raises an error if the file
            ' is missing or is not an image, and that ends the method.
            filepath = Trim(rec.Fields("f13").Value)
            frm.PictureBox1.BackgroundImage = Image.FromFile(filepath)
            fs1 = New System.IO.MemoryStream()
            ' Saving in RawFormat writes the bytes in the image's own format, so a JPEG file is
            ' stored as JPEG bytes.
            frm.PictureBox1.BackgroundImage.Save(fs1, frm.PictureBox1.BackgroundImage.RawFormat)
            imgg = fs1.ToArray()
            ' SqlDbType.Image sends the byte array as binary data for the second column.
            prm = New SqlClient.SqlParameter("@photo", SqlDbType.Image)
            prm.Value = imgg
            cmd.Parameters.Add(prm)

            cmd.ExecuteNonQuery()


            rec.MoveNext()
        Loop
        Dim fs2 As System.IO.MemoryStream


        ' Pass 1 loads the first fixed picture, and passes 2 and 3 both load the second. The
        ' result is three rows: one with the first picture and two with the second.
        For a As Short = 1 To 3

            ' A new command on each pass starts with an empty parameter list, so no Clear is
            ' needed here.
            cmd = New SqlClient.SqlCommand(strq, con)
            ' The fixed pictures belong to no [print] row: their f1 is NULL.
            cmd.Parameters.AddWithValue("@f1", DBNull.Value)
            If a = 1 Then

                frm.PictureBox1.BackgroundImage = Image.FromFile("C:\Users\User\Desktop\picture.jpg")
            Else
                frm.PictureBox1.BackgroundImage = Image.FromFile("C:\Users\User\Desktop\picture3.jpg")
            End If

            fs2 = New System.IO.MemoryStream()
            frm.PictureBox1.BackgroundImage.Save(fs2, frm.PictureBox1.BackgroundImage.RawFormat)
            imgg1 = fs2.ToArray()
            prm1 = New SqlClient.SqlParameter("@photo", SqlDbType.Image)
            prm1.Value = imgg1
            cmd.Parameters.Add(prm1)

            cmd.ExecuteNonQuery()

        Next
        repo.Load(repo_file)

        ' Only the database name, user and password are set here; ServerName is left unset.
        ci.DatabaseName = Trim(db_name)
        ci.UserID = "sa"
        ci.Password = "YOUR_PASSWORD"
        ' Every table of the main report gets the same ConnectionInfo through its own LogOnInfo.
        ' Subreport tables are not touched here.
        For Each tb In repo.Database.Tables
            tbli = tb.LogOnInfo
            tbli.ConnectionInfo = ci
            tb.ApplyLogOnInfo(tbli)
        Next tb
        ' A new PageMargins has all four margins at 0.
        repo.PrintOptions.ApplyPageMargins(New CrystalDecisions.Shared.PageMargins())
        pd = New PrintForm
        ' Printing runs only when the user confirms the dialog. The image rows written above stay
        ' either way.
        If pd.PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then


            repo.PrintOptions.PrinterName = pd.PrintDialog1.PrinterSettings.PrinterName

            ' The number of copies and the page range come from the dialog. The False argument
            ' turns collation off.
            repo.PrintToPrinter(pd.PrintDialog1.PrinterSettings.Copies, False, pd.PrintDialog1.PrinterSettings.FromPage, pd.PrintDialog1.PrinterSettings.ToPage)


        End If

        con.Close()
        DatabaseConnection.Close()

    End Function
    ''' <summary>
    ''' Prints repo_file for one medic record. It removes earlier 'medic ph' rows and reads the
    ''' first [print] row whose f10 is 'medic file' or 'medic file1'. It saves the picture named in
    ''' that row's f11 as a new 'medic ph' row, then copies the row's other fields into text objects
    ''' of the main report and of subreport rep2. svr and xpass build the ADO connection, and xpass
    ''' is also the report logon password.
    ''' </summary>
    Function prn_medic(ByVal db_name As String, ByVal repo_file As String, ByVal svr As String, ByVal xpass As String) As Boolean

        DatabaseConnection = New ADODB.Connection
        DatabaseConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        DatabaseConnection.CommandTimeout = 0
        DatabaseConnection.Open("Provider=SQLOLEDB.1;Password=" & xpass & ";Persist Security Info=True;User ID=sa;Initial Catalog= " & db_name & ";Data Source=" & svr)
        Dim rec As New ADODB.Recordset
        Dim rec1 As New ADODB.Recordset
        Dim path, path1, path2, path3, path4, path5, path6, path7, path8, path9 As String
        Dim repo As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim tb As CrystalDecisions.CrystalReports.Engine.Table
        Dim tbli As New CrystalDecisions.Shared.TableLogOnInfo
        Dim tblis As New CrystalDecisions.Shared.TableLogOnInfos
        Dim ci As New CrystalDecisions.Shared.ConnectionInfo
        Dim pd As PrintForm
        Dim frm As Form1
        Dim text31, text41, text61, text81, text21, text72, text92, text112 As CrystalDecisions.CrystalReports.Engine.TextObject
        Dim imgg() As Byte
        Dim fs1 As System.IO.MemoryStream

        ' Deleting first means that after this call [print] holds at most one 'medic ph' row.
        DatabaseConnection.Execute("delete from [print] where f10 = 'medic ph'")

        ' rec supplies the field values. rec1 spans all of [print] and serves only to append the
        ' picture row.
        rec.Open("select * from [print] where f10 = 'medic file1' or f10 = 'medic file' ", DatabaseConnection, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
        rec1.Open("select * from [print] ", DatabaseConnection, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
        frm = New Form1

        ' Only the current row of rec is read, which is the first match; if nothing matches, the
        ' recordset is at EOF. A NULL field becomes an empty string. For example, a NULL f11 gives
        ' path2 = "", and then no picture row is added.
        path2 = Trim(IIf(IsDBNull(rec.Fields("f11").Value) = True, "", rec.Fields("f11").Value))
        path = Trim(IIf(IsDBNull(rec.Fields("f12").Value) = True, "", rec.Fields("f12").Value))
        path1 = Trim(IIf(IsDBNull(rec.Fields("f13").Value) = True, "", rec.Fields("f13").Value))
        path3 = Trim(IIf(IsDBNull(rec.Fields("f2").Value) = True, "", rec.Fields("f2").Value))
        path4 = Trim(IIf(IsDBNull(rec.Fields("f14").Value) = True, "", rec.Fields("f14").Value))
        path5 = Trim(IIf(IsDBNull(rec.Fields("f15").Value) = True, "", rec.Fields("f15").Value))
        path6 = Trim(IIf(IsDBNull(rec.Fields("f16").Value) = True, "", rec.Fields("f16").Value))
        path7 = Trim(IIf(IsDBNull(rec.Fields("f17").Value) = True, "", rec.Fields("f17").Value))
        path8 = Trim(IIf(IsDBNull(rec.Fields("f18").Value) = True, "", rec.Fields("f18").Value))
        ' The picture row is added only when f11 names a file that exists.
        If path2 <> "" Then
            If IO.File.Exists(path2) = True Then
                rec1.AddNew()
                frm.PictureBox1.BackgroundImage = Image.FromFile(path2)
                fs1 = New System.IO.MemoryStream()
                frm.PictureBox1.BackgroundImage.Save(fs1, frm.PictureBox1.BackgroundImage.RawFormat)
                imgg = fs1.ToArray()
                rec1.Fields("photo").Value = imgg
                rec1.Fields("f10").Value = "medic ph"
            End If

        End If
        ' Update commits the new row, in which only photo and f10 are set.
        rec1.Update()


        repo.Load(repo_file)

        ci.DatabaseName = db_name
        ci.UserID = "sa"
        ci.Password = xpass

        For Each tb In repo.Database.Tables
            tbli = tb.LogOnInfo
            tbli.ConnectionInfo = ci
            tb.ApplyLogOnInfo(tbli)
        Next tb
        ' Subreport rep2 has its own tables, so they need the same ConnectionInfo applied
        ' separately. The report must contain a subreport named rep2.
        For Each tb In repo.Subreports.Item("rep2").Database.Tables
            tbli = tb.LogOnInfo
            tbli.ConnectionInfo = ci
            tb.ApplyLogOnInfo(tbli)
        Next tb
        ' These names must match the text objects in the layout of the main report and of rep2.
        text31 = repo.ReportDefinition.ReportObjects.Item("text3")
        text41 = repo.ReportDefinition.ReportObjects.Item("text4")
        text61 = repo.ReportDefinition.ReportObjects.Item("text6")
        text81 = repo.ReportDefinition.ReportObjects.Item("text8")
        text21 = repo.ReportDefinition.ReportObjects.Item("text2")
        text72 = repo.Subreports("rep2").ReportDefinition.ReportObjects.Item("text7")
        text92 = repo.Subreports("rep2").ReportDefinition.ReportObjects.Item("text9")
        text112 = repo.Subreports("rep2").ReportDefinition.ReportObjects.Item("text11")

        ' The mapping is f12 to text3, f17 to text4, f18 to text6, f13 to text8 and f2 to text2.
        ' In rep2 it is f14 to text7, f15 to text9 and f16 to text11.
        text31.Text = path
        text41.Text = path7
        text61.Text = path8
        text81.Text = path1
        text21.Text = path3
        text72.Text = path4
        text92.Text = path5
        text112.Text = path6
        pd = New PrintForm
        If pd.PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then


            repo.PrintOptions.PrinterName = pd.PrintDialog1.PrinterSettings.PrinterName

            repo.PrintToPrinter(pd.PrintDialog1.PrinterSettings.Copies, False, pd.PrintDialog1.PrinterSettings.FromPage, pd.PrintDialog1.PrinterSettings.ToPage)


        End If

        DatabaseConnection.Close()

    End Function
    ''' <summary>
    ''' Stores each [print] row's picture in its photo column, then prints repo_file with header
    ''' text from the last row read. svr selects the server; the password is fixed.
    ''' </summary>
    Function prn_photo(ByVal db_name As String, ByVal repo_file As String, ByVal svr As String) As Boolean
        Dim rec As New ADODB.Recordset
        Dim tb As CrystalDecisions.CrystalReports.Engine.Table
        Dim tbli As New CrystalDecisions.Shared.TableLogOnInfo
        Dim tblis As New CrystalDecisions.Shared.TableLogOnInfos
        Dim ci As New CrystalDecisions.Shared.ConnectionInfo
        Dim pd As PrintForm
        Dim frm As Form1
        Dim text131, text141, text151, text251, text21, text171, text161, text181 As CrystalDecisions.CrystalReports.Engine.TextObject
        Dim imgg() As Byte
        Dim fs1 As System.IO.MemoryStream


        DatabaseConnection = New ADODB.Connection
        DatabaseConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        DatabaseConnection.CommandTimeout = 0
        DatabaseConnection.Open("Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=sa;Initial Catalog= " & db_name & ";Data Source=" & svr)


        ' The recordset is opened for editing because the loop writes photo back into each row.
        rec.Open("select * from [print] ", DatabaseConnection, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

        frm = New Form1

        Dim pn As String
        Dim cnt2 As String
        Dim aa As String
        Dim bb As String
        Dim cc As String
        Dim dd As String
        Dim job_order_number As String
        Dim hh As String

        ' pn to hh are overwritten on every row, so after the loop they hold the last row's
        ' values. With three rows, for example, only the third row's f1, f2, f3, f4, f5, f6, f8
        ' and f15 reach the report.
        Do While rec.EOF = False
            Dim ee As String
            Dim picture_path As String

            pn = rec.Fields("f1").Value
            cnt2 = rec.Fields("f4").Value
            aa = rec.Fields("f2").Value
            bb = rec.Fields("f3").Value
            cc = rec.Fields("f5").Value
            dd = rec.Fields("f6").Value
            ee = rec.Fields("f7").Value
            ' The added space is kept in the printed text.
            job_order_number = rec.Fields("f8").Value & " "
            hh = rec.Fields("f15").Value & " "
            ' A NULL f13 becomes " ", and Trim turns that into "", so that row gets no new
            ' picture.
            picture_path = Trim(IIf(IsDBNull(rec.Fields("f13").Value) = True, " ", rec.Fields("f13").Value))

            If picture_path <> "" Then
                If IO.File.Exists(picture_path) = True Then

                    frm.PictureBox1.BackgroundImage = Image.FromFile(picture_path)
                    fs1 = New System.IO.MemoryStream()
                    frm.PictureBox1.BackgroundImage.Save(fs1, frm.PictureBox1.BackgroundImage.RawFormat)
                    imgg = fs1.ToArray()
                    ' photo changes only for rows whose picture file exists; other rows keep their
                    ' stored value.
                    rec.Fields("photo").Value = imgg

                End If
            End If
            ' Update is called for every row, whether or not it was changed.
            rec.Update()
            rec.MoveNext()
        Loop


        Dim repo As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        repo.Load(repo_file)

        ' The logon is set up as in prn_pict and applies only to the main report's tables.
        ci.DatabaseName = Trim(db_name)
        ci.UserID = "sa"
        ci.Password = "YOUR_PASSWORD"
        For Each tb In repo.Database.Tables
            tbli = tb.LogOnInfo
            tbli.ConnectionInfo = ci
            tb.ApplyLogOnInfo(tbli)
        Next tb

        ' The mapping is f1 to text13, f4 to text14, f2 to text15, f15 to text25, f3 to text16, f5
        ' to text17 and f6 to text18.
        text131 = repo.ReportDefinition.ReportObjects.Item("text13")

        text141 = repo.ReportDefinition.ReportObjects.Item("text14")

        text151 = repo.ReportDefinition.ReportObjects.Item("text15")

        text161 = repo.ReportDefinition.ReportObjects.Item("text16")
        text171 = repo.ReportDefinition.ReportObjects.Item("text17")
        text181 = repo.ReportDefinition.ReportObjects.Item("text18")
        text21 = repo.ReportDefinition.ReportObjects.Item("text2")
        text251 = repo.ReportDefinition.ReportObjects.Item("text25")

        text131.Text = pn

        text141.Text = cnt2

        text151.Text = aa

        text251.Text = hh

        ' text2 gets a fixed caption, with the job order number (f8 plus a space) inside
        ' parentheses.
        text21.Text = "امر شغل رقم ( " & job_order_number & " )"
        text161.Text = bb
        text171.Text = cc
        text181.Text = dd
        pd = New PrintForm
        If pd.PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then


            repo.PrintOptions.PrinterName = pd.PrintDialog1.PrinterSettings.PrinterName

            repo.PrintToPrinter(pd.PrintDialog1.PrinterSettings.Copies, False, pd.PrintDialog1.PrinterSettings.FromPage, pd.PrintDialog1.PrinterSettings.ToPage)


        End If

        DatabaseConnection.Close()

    End Function
    ''' <summary>
    ''' Encodes xx as a QR code and saves it at the path xfile in BMP format, whatever the file
    ''' extension is. Any exception from encoding or saving is caught and dropped, so the caller
    ''' gets no sign of a failure.
    ''' </summary>
    Public Sub print_qr(ByVal xx As String, ByVal xfile As String)
        Dim qr As New MessagingToolkit.QRCode.Codec.QRCodeEncoder
        Dim bmp As System.Drawing.Image
        Try
            ' The encoder's image is copied into a new Bitmap before it is saved.
            bmp = New Bitmap(qr.Encode(xx))
            bmp.Save(xfile, System.Drawing.Imaging.ImageFormat.Bmp)

        Catch ex As Exception

        End Try

    End Sub


End Class
