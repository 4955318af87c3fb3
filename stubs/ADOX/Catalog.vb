' Stand-in for COM's ADOX Catalog, which can't be had here. An Access file (Provider=
' Microsoft.ACE.OLEDB.12.0) is a SQLite file for the ADODB stand-in (stubs/ADODB), and an empty
' file is an empty SQLite database: Create makes it.
Public Class Catalog
    ''' <summary>Makes the empty database file that the connection string's Data Source names.</summary>
    Public Sub Create(ConnectString As String)
        Dim file = Regex.Match(ConnectString, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim().Replace("\"c, Path.DirectorySeparatorChar)
        If IO.File.Exists(file) Then Throw New IOException("Database already exists.")
        IO.File.Create(file).Close()
    End Sub
End Class
