Public Class uploade_f
    Inherits fast_up

    ' fast_up's upload of pCompleteLocalPath to PFtpLink, under the name pnew_name & Pext.
    Protected Overrides Function UploadName() As String
        Return pnew_name & Pext
    End Function
End Class
