Imports System.IO
Imports System.Net

Public Class fast_up
    ' Uploads pCompleteLocalPath to PFtpLink as UploadName() while the bar shows how much is sent.
    Private Sub fast_up_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        xresult = False
        Try
            Dim request As WebRequest = WebRequest.Create(PFtpLink & UploadName())
            request.Credentials = New NetworkCredential(pUName, pPWD)
            request.Method = WebRequestMethods.Ftp.UploadFile
            Label1.Text = UploadName()
            Using sourceStream As Stream = File.OpenRead(pCompleteLocalPath), requestStream As Stream = request.GetRequestStream()
                Dim buffer As Byte() = New Byte(10239) {}
                Dim bytesRead As Integer = sourceStream.Read(buffer, 0, buffer.Length)
                Do While bytesRead > 0
                    requestStream.Write(buffer, 0, bytesRead)
                    ProgressBar1.Value = CInt(sourceStream.Position * 100 \ sourceStream.Length)
                    Application.DoEvents()
                    bytesRead = sourceStream.Read(buffer, 0, buffer.Length)
                Loop
            End Using
            request.GetResponse().Close()
            xresult = True
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    ' The name the file takes on the server.
    Protected Overridable Function UploadName() As String
        Return pnew_name
    End Function
End Class
