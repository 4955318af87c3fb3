Module Module1
    Public up_file As String, PFtpLink As String
    Public pCompleteLocalPath As String, pnew_name As String, pUName As String, pPWD As String
    Public Pext As String, xresult As Boolean
    Public xu_date As Date

    Structure my_date
        Dim xd As Date
    End Structure
End Module
