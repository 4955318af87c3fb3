Imports System.IO
Imports System.Net

Public Class downForm
    ' Downloads pnew_name from PFtpLink into the file pCompleteLocalPath while the bar shows how much came.
    Private Sub downForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        xresult = False
        Try
            Dim request As WebRequest = WebRequest.Create(PFtpLink & pnew_name)
            request.Credentials = New NetworkCredential(pUName, pPWD)
            request.Method = WebRequestMethods.Ftp.GetFileSize
            Dim total As Long = request.GetResponse().ContentLength
            request = WebRequest.Create(PFtpLink & pnew_name)
            request.Credentials = New NetworkCredential(pUName, pPWD)
            request.Method = WebRequestMethods.Ftp.DownloadFile
            Label1.Text = pnew_name
            Using response As WebResponse = request.GetResponse(), sourceStream As Stream = response.GetResponseStream(), targetStream As Stream = File.Create(pCompleteLocalPath)
                Dim buffer As Byte() = New Byte(10239) {}
                Dim bytesRead As Integer = sourceStream.Read(buffer, 0, buffer.Length)
                Do While bytesRead > 0
                    targetStream.Write(buffer, 0, bytesRead)
                    If total > 0 Then ProgressBar1.Value = CInt(Math.Min(100, targetStream.Position * 100 \ total))
                    Application.DoEvents()
                    bytesRead = sourceStream.Read(buffer, 0, buffer.Length)
                Loop
            End Using
            xresult = True
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub
End Class
