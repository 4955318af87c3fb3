Imports System.IO
Imports System.Net

Public Class fast_up
    ' Uploads pCompleteLocalPath to PFtpLink as UploadName() while the bar shows how much is sent.
    Private Sub fast_up_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        xresult = False
        Label1.Text = UploadName()
        Me.Refresh()
        Label1.Refresh()
        Try
            SendFile(PFtpLink & UploadName(), pUName, pPWD, pCompleteLocalPath, ProgressBar1)
            xresult = True
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    ' The name the file takes on the server.
    Protected Overridable Function UploadName() As String
        Return pnew_name
    End Function

    ''' <summary>Uploads the file localPath to the FTP address link while bar shows how much is sent; throws when the server does not take it.</summary>
    Public Shared Sub SendFile(ByVal link As String, ByVal user As String, ByVal password As String, ByVal localPath As String, ByVal bar As ProgressBar)
        Dim request As WebRequest = WebRequest.Create(link)
        request.Credentials = New NetworkCredential(user, password)
        request.Method = WebRequestMethods.Ftp.UploadFile
        Using sourceStream As Stream = File.OpenRead(localPath), requestStream As Stream = request.GetRequestStream()
            Dim buffer As Byte() = New Byte(10239) {}
            Dim bytesRead As Integer = sourceStream.Read(buffer, 0, buffer.Length)
            Do While bytesRead > 0
                requestStream.Write(buffer, 0, bytesRead)
                bar.Value = CInt(sourceStream.Position * 100 \ sourceStream.Length)
                bar.Update()
                bytesRead = sourceStream.Read(buffer, 0, buffer.Length)
            Loop
        End Using
        request.GetResponse().Close()
    End Sub
End Class
