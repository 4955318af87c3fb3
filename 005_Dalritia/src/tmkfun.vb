Namespace Global.tmkfun
    ''' <summary>The suite's FTP function class under the name the routines use: FtpTools' FtpClient.</summary>
    Public Class Class1
        Inherits FtpTools.FtpClient
    End Class
End Namespace
