' Stand-in for COM's ADO (ADODB) Connection, which can't be had here: it hands on to SQLite through
' Mono.Data.Sqlite. It is also the stand-in for SQL Server. A Provider=SQLOLEDB connection string
' opens one SQLite file per catalog: FOLDER/<Data Source, lower case, "\" as "_">/<Initial Catalog>.db,
' FOLDER being the ADODB_DATA environment variable, or the folder "sqlserver" beside the program;
' a catalog is made empty on its first Open. Any other provider (Microsoft.ACE.OLEDB.12.0) opens the
' file its Data Source names, which must exist, as SQLite. Given SQL runs as written; the SQL Server
' statements the suite sends get plain behaviour on those files: use [db] opens the catalog db,
' ALTER DATABASE [db] SET RECOVERY SIMPLE sets its journal to be deleted at each commit, DBCC
' SHRINKFILE is a VACUUM, BACKUP DATABASE [db] TO DISK = 'path' (or "?" markers with a Command's
' values) copies its file to path,
' SERVERPROPERTY('...') answers from this machine and SQLite, and sys.databases and
' SYS.MASTER_FILES list the catalogs of the server's folder.
Public Class Connection
    Private Const NamePattern As String = "(?:\[(?<name>(?:[^\]]|\]\])+)\]|(?<name>[\w$#@]+))"
    Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
    Public Property CommandTimeout As Integer = 30
    Friend Db As SqliteConnection
    Private serverFolder As String
    Private dataSource As String
    Private catalog As String

    Public Sub Open(ConnectionString As String)
        Dim keys As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each part In ConnectionString.Split(";"c)
            Dim i = part.IndexOf("="c)
            If i > 0 Then keys(part.Substring(0, i).Trim()) = part.Substring(i + 1).Trim()
        Next
        Dim provider = "", catalogName = ""
        keys.TryGetValue("Provider", provider)
        keys.TryGetValue("Data Source", dataSource)
        keys.TryGetValue("Initial Catalog", catalogName)
        If provider IsNot Nothing AndAlso provider.StartsWith("SQLOLEDB", StringComparison.OrdinalIgnoreCase) Then
            Dim folder = Environment.GetEnvironmentVariable("ADODB_DATA")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sqlserver")
            serverFolder = Path.Combine(LocalPath(folder), If(dataSource, "").ToLowerInvariant().Replace("\"c, "_"c))
            Directory.CreateDirectory(serverFolder)
            OpenFile(CatalogFile(catalogName, True))
        Else
            Dim file = LocalPath(dataSource)
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException("Could not find file '" & file & "'.", file)
            OpenFile(file)
        End If
    End Sub

    Public Sub Close()
        If Db IsNot Nothing Then Db.Dispose()
        Db = Nothing
    End Sub

    Public Sub Execute(CommandText As String)
        Execute(CommandText, Nothing)
    End Sub

    ''' <summary>A statement whose "?" markers take values, in order (Command.Execute's Parameters).</summary>
    Friend Sub Execute(CommandText As String, values As Object())
        Dim m = Match(CommandText, "^\s*use\s+" & NamePattern & "\s*;?\s*$")
        If m.Success Then
            OpenFile(CatalogFile(Name(m), False))
            Return
        End If
        m = Match(CommandText, "^\s*ALTER\s+DATABASE\s+" & NamePattern & "\s+SET\s+RECOVERY\s+SIMPLE\b")
        If m.Success Then
            ' SIMPLE recovery keeps no log past a commit: SQLite's rollback journal deleted at each commit.
            Using db = New SqliteConnection("Data Source=" & CatalogFile(Name(m), False))
                db.Open()
                Using c = db.CreateCommand()
                    c.CommandText = "PRAGMA journal_mode=DELETE"
                    c.ExecuteNonQuery()
                End Using
            End Using
            Return
        End If
        m = Match(CommandText, "^\s*DBCC\s+SHRINKFILE\s*\(\s*(?:N?'(?<quoted>(?:[^']|'')*)'|" & NamePattern & ")\s*(?:,\s*\d+\s*)?\)\s*;?\s*$")
        If m.Success Then
            Dim file = If(m.Groups("quoted").Success, m.Groups("quoted").Value.Replace("''", "'"), Name(m))
            If Not {catalog, catalog & "_log"}.Contains(file, StringComparer.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("Could not locate file '" & file & "' for database '" & catalog & "' in sys.database_files.")
            End If
            Command("VACUUM").ExecuteNonQuery()
            Return
        End If
        m = Match(CommandText, "^\s*BACKUP\s+DATABASE\s+(?:" & NamePattern & "|(?<nameMarker>\?))\s+TO\s+DISK\s*=\s*(?:N?'(?<path>(?:[^']|'')*)'|(?<pathMarker>\?))\s*(?:WITH\s+[\w\s,]*)?;?\s*$")
        If m.Success Then
            Dim catalogName = If(m.Groups("nameMarker").Success, CStr(values(0)), Name(m))
            Dim target = If(m.Groups("pathMarker").Success, CStr(values(If(m.Groups("nameMarker").Success, 1, 0))), m.Groups("path").Value.Replace("''", "'"))
            File.Copy(CatalogFile(catalogName, False), LocalPath(target), True)
            Return
        End If
        Using c = Command(CommandText)
            For Each value In If(values, {})
                c.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            c.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>A command on the open file, with SERVERPROPERTY answered and the sys tables filled.</summary>
    Friend Function Command(sql As String) As SqliteCommand
        If Db Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        sql = Regex.Replace(sql, "SERVERPROPERTY\s*\(\s*N?'(\w+)'\s*\)", Function(p) ServerProperty(p.Groups(1).Value), RegexOptions.IgnoreCase)
        If serverFolder IsNot Nothing AndAlso Regex.IsMatch(sql, "\bsys\s*\.\s*(databases|master_files)\b", RegexOptions.IgnoreCase) Then FillSys()
        Dim c = Db.CreateCommand()
        c.CommandText = sql
        If CommandTimeout > 0 Then c.CommandTimeout = CommandTimeout
        Return c
    End Function

    Private Function ServerProperty(name As String) As String
        Select Case name.ToLowerInvariant()
            Case "machinename" : Return "'" & Environment.MachineName.Replace("'", "''") & "'"
            Case "servername" : Return "'" & dataSource.Replace("'", "''") & "'"
            Case "edition" : Return "'SQLite'"
            Case "productversion" : Return "'" & Db.ServerVersion & "'"
            Case "isclustered" : Return "0"
            Case Else : Return "NULL"
        End Select
    End Function

    ''' <summary>sys.databases and sys.master_files, an in-memory database of the server folder's catalogs.</summary>
    Private Sub FillSys()
        Try
            Run("DETACH DATABASE sys")
        Catch ex As SqliteException
        End Try
        Run("ATTACH DATABASE ':memory:' AS sys")
        Run("CREATE TABLE sys.databases (name TEXT COLLATE NOCASE, database_id INTEGER)")
        Run("CREATE TABLE sys.master_files (database_id INTEGER, file_id INTEGER, type_desc TEXT, name TEXT COLLATE NOCASE, physical_name TEXT)")
        Dim files = Catalogs()
        For i = 0 To files.Length - 1
            Dim name = Path.GetFileNameWithoutExtension(files(i))
            Run("INSERT INTO sys.databases VALUES (@p0, @p1)", name, i + 5)
            Run("INSERT INTO sys.master_files VALUES (@p0, 1, 'ROWS', @p1, @p2)", i + 5, name, files(i))
            Run("INSERT INTO sys.master_files VALUES (@p0, 2, 'LOG', @p1, @p2)", i + 5, name & "_log", files(i) & "-journal")
        Next
    End Sub

    Private Sub Run(sql As String, ParamArray values() As Object)
        Using c = Db.CreateCommand()
            c.CommandText = sql
            For i = 0 To values.Length - 1
                c.Parameters.AddWithValue("@p" & i, values(i))
            Next
            c.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Catalogs() As String()
        Dim files = Directory.GetFiles(serverFolder, "*.db")
        Array.Sort(files, StringComparer.Ordinal)
        Return files
    End Function

    ''' <summary>The file of a catalog of this server, found whatever its case; a new one only when create.</summary>
    Private Function CatalogFile(name As String, create As Boolean) As String
        If serverFolder Is Nothing Then Throw New InvalidOperationException("This connection is not to a server.")
        Dim found = Catalogs().FirstOrDefault(Function(f) String.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase))
        If found IsNot Nothing Then Return found
        If create AndAlso name <> "" Then Return Path.Combine(serverFolder, name & ".db")
        Throw New InvalidOperationException("Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
    End Function

    Private Sub OpenFile(file As String)
        Close()
        catalog = Path.GetFileNameWithoutExtension(file)
        Db = New SqliteConnection("Data Source=" & file)
        Db.Open()
    End Sub

    Private Shared Function Match(sql As String, pattern As String) As Match
        Return Regex.Match(sql, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    End Function

    Private Shared Function Name(m As Match) As String
        Return m.Groups("name").Value.Replace("]]", "]")
    End Function

    ''' <summary>Windows paths the code builds, with "\" as this system's separator.</summary>
    Friend Shared Function LocalPath(p As String) As String
        Return If(p, "").Replace("\"c, Path.DirectorySeparatorChar)
    End Function
End Class
