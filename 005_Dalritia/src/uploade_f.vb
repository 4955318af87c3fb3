Imports System.IO
Imports System.Net

''' <summary>
''' The upload window: it shows xstr_l, uploads pCompleteLocalPath to the FTP folder PFtpLink as
''' pnew_name with pUName and pPWD while the bar shows how much is sent, sets xdown_d to whether the
''' server took the whole file, and closes.
''' </summary>
Public Class uploade_f
    Public xstr_l As String

    Private Sub uploade_f_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Label1.Text = xstr_l
        Label2.Text = pnew_name
        Application.DoEvents()
        xdown_d = False
        Try
            Dim request As WebRequest = WebRequest.Create(PFtpLink & "/" & pnew_name)
            request.Credentials = New NetworkCredential(pUName, pPWD)
            request.Method = WebRequestMethods.Ftp.UploadFile
            Using sourceStream As Stream = File.OpenRead(pCompleteLocalPath), requestStream As Stream = request.GetRequestStream()
                Dim buffer As Byte() = New Byte(10239) {}
                Dim bytesRead As Integer = sourceStream.Read(buffer, 0, buffer.Length)
                Do While bytesRead > 0
                    requestStream.Write(buffer, 0, bytesRead)
                    ProgressBar1.Value = CInt(sourceStream.Position * 100 \ Math.Max(sourceStream.Length, 1))
                    Application.DoEvents()
                    bytesRead = sourceStream.Read(buffer, 0, buffer.Length)
                Loop
            End Using
            request.GetResponse().Close()
            xdown_d = True
        Catch ex As Exception
            write_log("upload --- " & ex.Message)
        End Try
        Me.Close()
    End Sub
End Class
