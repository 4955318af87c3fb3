Imports System.IO

Partial Class rec_avi
    Dim xframe As Integer

    ''' <summary>Saves the screen as the next frame, AVI\frm0N.png from N = 1: the names ffmpeg reads as frm0%d.png.</summary>
    Public Sub get_frame()
        Dim avi_folder As String = Path.Combine(My.Application.Info.DirectoryPath, "AVI")
        Directory.CreateDirectory(avi_folder)
        xframe = xframe + 1
        Using bm As New Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height), g As Graphics = Graphics.FromImage(bm)
            g.CopyFromScreen(New Point(0, 0), New Point(0, 0), bm.Size)
            bm.Save(Path.Combine(avi_folder, "frm0" & xframe & ".png"), Imaging.ImageFormat.Png)
        End Using
    End Sub
End Class
