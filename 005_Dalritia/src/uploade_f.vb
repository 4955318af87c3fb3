''' <summary>
''' The upload window: it shows xstr_l, uploads pCompleteLocalPath to the FTP folder PFtpLink as
''' pnew_name with pUName and pPWD while the bar shows how much is sent (FtpTools' fast_up.SendFile),
''' sets xdown_d to whether the server took the whole file, and closes.
''' </summary>
Public Class uploade_f
    Public xstr_l As String

    Private Sub uploade_f_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Label1.Text = xstr_l
        Label2.Text = pnew_name
        Me.Refresh()
        xdown_d = False
        Try
            FtpTools.fast_up.SendFile(PFtpLink & "/" & pnew_name, pUName, pPWD, pCompleteLocalPath, ProgressBar1)
            xdown_d = True
        Catch ex As Exception
            write_log("upload --- " & ex.Message)
        End Try
        Me.Close()
    End Sub
End Class
