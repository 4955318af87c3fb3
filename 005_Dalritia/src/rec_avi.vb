''' <summary>
''' Records a clip into the AVI folder under the application folder. Button1 empties that folder and
''' starts Timer1, which calls get_frame on each tick, and Timer2, which ends the run on its second
''' tick. stop_avi halts Timer1, has ffmpeg join the frm0-numbered PNGs there into tmk_avi.avi, and
''' then deletes them; FormClosed also runs it.
''' </summary>
Public Class rec_avi
    Dim xcounter As Integer
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim avi_folder As String
        avi_folder = My.Application.Info.DirectoryPath & "\AVI"

        ' Kill raises an error when nothing matches or the folder is absent, so errors are ignored
        ' here and an empty folder still starts a run.
        On Error Resume Next
        Kill(avi_folder & "\*.*")
        On Error GoTo 0
        Button1.Enabled = False
        Button2.Enabled = True

        Timer1.Enabled = True
        Timer2.Enabled = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        stop_avi()
        Me.Close()

    End Sub
    Public Sub stop_avi()
        Dim ret As Integer
        Dim str As String
        Dim program_folder As String
        Dim str_path As String
        Dim sb As New System.Text.StringBuilder(256)

        Dim short_program_folder As String

        Timer1.Enabled = False
        program_folder = My.Application.Info.DirectoryPath

        str_path = "e:\" & "ffmpeg.exe"
        str = " -video_size 1024x768 - framerate 1 -i " & My.Application.Info.DirectoryPath & "\AVI\frm0%d.png xxx.avi"
        ' The 8.3 short form has no spaces, which keeps each unquoted path in the ffmpeg command a
        ' single argument.
        GetShortPathName(program_folder, sb, sb.Capacity)
        short_program_folder = sb.ToString()
        str = short_program_folder & "\ffmpeg.exe  -video_size 1024x768 -framerate 3  -i " & short_program_folder & "\AVI\frm0%d.png  " & short_program_folder & "\AVI\tmk_avi.avi"
        ' Shell waits with no timeout, so the PNGs are deleted only after ffmpeg has finished
        ' reading them.
        ret = Shell(str, AppWinStyle.Hide, True, -1)
        On Error Resume Next
        Kill(short_program_folder & "\AVI\*.png")
        On Error GoTo 0
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        get_frame()
    End Sub

    Private Sub rec_avi_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        stop_avi()
    End Sub

    Private Sub rec_avi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width - 50
        Me.Top = Screen.PrimaryScreen.WorkingArea.Bottom - Me.Height - 50
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        xcounter = xcounter + 1
        ' xcounter is never reset, and Timer2 starts only from Button1, so its second tick ends
        ' the recording.
        If xcounter = 2 Then
            stop_avi()
            Me.Close()

        End If
    End Sub
End Class
