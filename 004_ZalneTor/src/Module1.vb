Module Module1
    Public up_file As String, xu_date As Date
    Public xdata_f As String, ReportFile As String
    Public PrintPath As String, xresult As Boolean
    Public DatabaseConnection As ADODB.Connection

    ' The date of the installed update, one record of the local UpdateN.TAM file.
    Structure my_date
        Dim Value As Date
    End Structure

    ' Adds a dated line to log.txt beside the program.
    Sub write_log(ByVal xtext As String)
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.txt"), Now & " " & xtext & vbCrLf)
    End Sub
End Module
