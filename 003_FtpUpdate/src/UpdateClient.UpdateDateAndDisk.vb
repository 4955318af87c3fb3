Partial Public Class UpdateClient
    Public up_file As String
    Public xu_date As Date

    ' The date of the installed update, one record of the local UpdateN.TAM file.
    Public Structure my_date
        Public xd As Date
    End Structure

    ' The serial number of the hard disk chosen by mvarCurrentDrive, or "" when it can not be read.
    Public Function GetHDDInfoString() As String
        On Error GoTo error_g
        Dim obj = GetObject("winmgmts:\\.\root\cimv2")
        For Each obj1 As Object In obj.ExecQuery("Select * from Win32_DiskDrive Where Index = " & mvarCurrentDrive)
            Return Trim(obj1.SerialNumber)
        Next
error_g:
        Return ""
    End Function
End Class
