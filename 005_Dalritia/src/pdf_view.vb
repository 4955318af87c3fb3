''' <summary>
''' Shows page images L_1.jpg to L_3.jpg from the application folder in PictureBox1 and stores the
''' user's answer in xAGree. Load opens page 1. Button3 and Button4 step forward and back through
''' xp_no. Button5, Button6 and Button7 jump straight to pages 1, 2 and 3, set the xp1 to xp3 flags
''' and call chk_p to set Button1's enabled state. Button1 stores True and Button2 stores False, and
''' each then closes the form.
''' </summary>
Public Class pdf_view

    ''' <summary>
    ''' Page reached by Next and Previous, kept between 1 and 3; Load starts it at 1.
    ''' </summary>
    Private xp_no As Integer
    ''' <summary>
    ''' These three flags mark pages 1 to 3 as opened by Load or the jump buttons and are read only
    ''' by chk_p; once set they are never cleared.
    ''' </summary>
    Private xp1 As Boolean
    Private xp2 As Boolean
    Private xp3 As Boolean
    Private Sub pdf_view_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ff As String
        xp_no = 1
        xp1 = True
        ' A backslash is added only when the folder path lacks one, so "C:\App" gives
        ' "C:\App\L_1.jpg". Str(1) returns " 1" with a leading sign space, which Trim removes.
        ' Image.FromFile throws if the file is missing.
        ' GDI+ opens the path itself, which MONO_IOMAP doesn't map: / for \ (Windows takes both).
        ff = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath)) & "L_" & Trim(Str(xp_no)) & ".jpg"
        PictureBox1.Image = Image.FromFile(ff.Replace("\", "/"))
        chk_p()
    End Sub
    Public Sub chk_p()
        If xp1 And xp2 And xp3 Then
            Button1.Enabled = True

        Else
            Button1.Enabled = True

        End If

    End Sub
    Private Sub AxAcroPDF1_OnError(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        xAGree = True
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        xAGree = False
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim ff As String
        ' Next stops at page 3: from 2 it moves to 3, loads L_3.jpg and enables Button1, while at
        ' 3 the click does nothing.
        If xp_no >= 1 And xp_no < 3 Then
            xp_no = xp_no + 1
            ' Same folder-and-name rule as in Load, with the page number taken from xp_no.
            ff = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath)) & "L_" & Trim(Str(xp_no)) & ".jpg"
            PictureBox1.Image = Image.FromFile(ff.Replace("\", "/"))
            If xp_no = 3 Then Button1.Enabled = True
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim ff As String
        ' Previous stops at page 1; from 3 it goes to 2 and loads L_2.jpg, and Button1 keeps
        ' whatever state it had.
        If xp_no > 1 Then
            xp_no = xp_no - 1
            ff = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath)) & "L_" & Trim(Str(xp_no)) & ".jpg"
            PictureBox1.Image = Image.FromFile(ff.Replace("\", "/"))
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim ff As String
        ' xp_no is left unchanged, so a later Next or Previous steps from the page those buttons
        ' last reached, not from page 2.
        xp2 = True
        ff = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath)) & "L_" & "2.jpg"
        PictureBox1.Image = Image.FromFile(ff.Replace("\", "/"))
        chk_p()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim ff As String
        xp3 = True
        ff = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath)) & "L_" & "3.jpg"
        PictureBox1.Image = Image.FromFile(ff.Replace("\", "/"))
        chk_p()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ff As String
        xp1 = True
        ff = IIf(Microsoft.VisualBasic.Right(My.Application.Info.DirectoryPath, 1) <> "\", Trim(My.Application.Info.DirectoryPath) & "\", Trim(My.Application.Info.DirectoryPath)) & "L_" & "1.jpg"
        PictureBox1.Image = Image.FromFile(ff.Replace("\", "/"))
        chk_p()
    End Sub
End Class
