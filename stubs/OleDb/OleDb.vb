' Replacement for System.Data.OleDb and the Access engine (Provider=Microsoft.ACE.OLEDB.12.0), which
' can't be had here (Mono's OleDb throws "OleDb is not implemented"): only the classes and members
' Dalritia names. A connection hands on to the ADODB stand-in (stubs/ADODB), which opens the SQLite
' file of the same connection string (an Access file is a SQLite file there). Access DDL that SQLite
' rejects is taken as SQLite's own: "AUTOINCREMENT PRIMARY KEY" is an integer key that numbers
' itself. Dalritia's build compiles this file in; VB takes these types over System.Data's.
Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Implements IDisposable
        Friend ReadOnly Ado As New ADODB.Connection
        Private ReadOnly connectionString As String

        Public Sub New(connectionString As String)
            Me.connectionString = connectionString
        End Sub

        Public Sub Open()
            Ado.Open(connectionString)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Ado.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly commandText As String
        Private ReadOnly connection As OleDbConnection

        Public Sub New(cmdText As String, connection As OleDbConnection)
            commandText = cmdText
            Me.connection = connection
        End Sub

        ''' <summary>Runs the statement; the rows it changed.</summary>
        Public Function ExecuteNonQuery() As Integer
            connection.Ado.Execute(Text.RegularExpressions.Regex.Replace(commandText, "\bAUTOINCREMENT\s+PRIMARY\s+KEY\b", "INTEGER PRIMARY KEY", Text.RegularExpressions.RegexOptions.IgnoreCase))
            Dim changes As New ADODB.Recordset
            changes.Open("SELECT changes()", connection.Ado)
            Return CInt(changes.Fields(0).Value)
        End Function
    End Class

    ''' <summary>Declared by Dalritia and never read.</summary>
    Public Class OleDbDataReader
    End Class
End Namespace
