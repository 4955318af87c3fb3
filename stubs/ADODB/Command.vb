' Stand-in for COM's ADO (ADODB) Command: a statement with "?" markers run on its ActiveConnection,
' the values handed in as Execute's Parameters array (see Connection.vb).
Public Class Command
    Public Property ActiveConnection As Connection
    Public Property CommandText As String

    Public Sub Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing)
        ActiveConnection.Execute(CommandText, CType(Parameters, Object()))
    End Sub
End Class
