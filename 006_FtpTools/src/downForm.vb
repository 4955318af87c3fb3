Imports System.IO
Imports System.Net

Public Class downForm
    ' Downloads pnew_name from PFtpLink into the file pCompleteLocalPath while the label counts what came.
    Private Sub downForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        xresult = False
        Me.Refresh()
        ProgressBar1.Refresh()
        Try
            Dim request As WebRequest = WebRequest.Create(PFtpLink & pnew_name)
            request.Credentials = New NetworkCredential(pUName, pPWD)
            request.Method = WebRequestMethods.Ftp.DownloadFile
            Using response As WebResponse = request.GetResponse(), sourceStream As Stream = response.GetResponseStream(), targetStream As Stream = File.Create(pCompleteLocalPath)
                Dim buffer As Byte() = New Byte(10239) {}
                Dim bytesRead As Integer = sourceStream.Read(buffer, 0, buffer.Length)
                Do While bytesRead > 0
                    targetStream.Write(buffer, 0, bytesRead)
                    Label1.Text = pnew_name & "  " & (targetStream.Position \ 1024) & " KB"
                    Label1.Update()
                    bytesRead = sourceStream.Read(buffer, 0, buffer.Length)
                Loop
            End Using
            xresult = True
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub
End Class
