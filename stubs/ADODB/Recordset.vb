' Stand-in for COM's ADO (ADODB) Recordset, Fields and Field: a client-side recordset. Open reads
' every row of the query from the connection's SQLite file; AddNew and Update write back to the
' table of a "select * from TABLE [where ...]" query, each row found again by SQLite's rowid.
Public Class Recordset
    Private ReadOnly cols As New List(Of String)
    Private ReadOnly rows As New List(Of Object())
    Private ReadOnly rowIds As New List(Of Object)
    Private ReadOnly edits As New Dictionary(Of Integer, Object)
    Private adding As Boolean
    Private pos As Integer
    Private table As String
    Private conn As Connection

    Public ReadOnly Property Fields As New Fields(Me)

    Public Sub Open(Source As Object, ActiveConnection As Object, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified)
        Close()
        conn = ActiveConnection
        Dim m = Regex.Match(CStr(Source), "^\s*select\s+\*\s+from\s+(?:\[(?<t>[^\]]+)\]|(?<t>\w+))(?<rest>(?:\s+(?:where|order)\b.*)?)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim reader As SqliteDataReader = Nothing
        If m.Success Then
            ' The same query with the rowid in front, so that Update finds each row again.
            Try
                reader = conn.Command("select _rowid_, * from [" & m.Groups("t").Value & "]" & m.Groups("rest").Value).ExecuteReader()
                table = m.Groups("t").Value
            Catch ex As SqliteException
            End Try
        End If
        If reader Is Nothing Then reader = conn.Command(CStr(Source)).ExecuteReader()
        Dim first = If(table Is Nothing, 0, 1)
        Using reader
            For i = first To reader.FieldCount - 1
                cols.Add(reader.GetName(i))
            Next
            While reader.Read()
                Dim values(reader.FieldCount - 1) As Object
                reader.GetValues(values)
                rowIds.Add(If(table Is Nothing, Nothing, values(0)))
                rows.Add(values.Skip(first).ToArray())
            End While
        End Using
    End Sub

    Public Sub Close()
        cols.Clear()
        rows.Clear()
        rowIds.Clear()
        edits.Clear()
        adding = False
        pos = 0
        table = Nothing
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return pos >= rows.Count AndAlso Not adding
        End Get
    End Property

    Public Sub MoveNext()
        If edits.Count > 0 OrElse adding Then Update()
        pos += 1
    End Sub

    Public Sub AddNew()
        If edits.Count > 0 OrElse adding Then Update()
        adding = True
    End Sub

    Public Sub Update()
        If edits.Count = 0 AndAlso Not adding Then Return
        If table Is Nothing Then Throw New InvalidOperationException("Insufficient key column information for updating or refreshing.")
        Dim names = edits.Keys.Select(Function(i) "[" & cols(i) & "]").ToArray()
        Dim sql As String
        If adding AndAlso names.Length = 0 Then
            sql = "INSERT INTO [" & table & "] DEFAULT VALUES"
        ElseIf adding Then
            sql = "INSERT INTO [" & table & "] (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", names.Select(Function(n, i) "@p" & i)) & ")"
        Else
            sql = "UPDATE [" & table & "] SET " & String.Join(", ", names.Select(Function(n, i) n & " = @p" & i)) & " WHERE _rowid_ = @rowid"
        End If
        Using c = conn.Command(sql)
            Dim k = 0
            For Each value In edits.Values
                c.Parameters.AddWithValue("@p" & k, value)
                k += 1
            Next
            If Not adding Then c.Parameters.AddWithValue("@rowid", rowIds(pos))
            c.ExecuteNonQuery()
        End Using
        If adding Then
            Dim row(cols.Count - 1) As Object
            For i = 0 To row.Length - 1
                row(i) = DBNull.Value
            Next
            rows.Add(row)
            rowIds.Add(conn.Command("SELECT last_insert_rowid()").ExecuteScalar())
            pos = rows.Count - 1
        End If
        For Each e In edits
            rows(pos)(e.Key) = e.Value
        Next
        edits.Clear()
        adding = False
    End Sub

    Friend ReadOnly Property Columns As List(Of String)
        Get
            Return cols
        End Get
    End Property

    Friend Property FieldValue(index As Integer) As Object
        Get
            If edits.ContainsKey(index) Then Return edits(index)
            If adding Then Return DBNull.Value
            NeedCurrentRow()
            Return rows(pos)(index)
        End Get
        Set(v As Object)
            If Not adding Then NeedCurrentRow()
            edits(index) = If(v, DBNull.Value)
        End Set
    End Property

    Private Sub NeedCurrentRow()
        If pos >= rows.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
    End Sub
End Class

''' <summary>The fields of the recordset's current row, by name (any case) or by index.</summary>
Public Class Fields
    Private ReadOnly rs As Recordset

    Friend Sub New(recordset As Recordset)
        rs = recordset
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return rs.Columns.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As Field
        Get
            Dim i As Integer
            If TypeOf Index Is String Then
                i = rs.Columns.FindIndex(Function(c) String.Equals(c, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Else
                i = CInt(Index)
            End If
            If i < 0 OrElse i >= Count Then Throw New ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            Return New Field(rs, i)
        End Get
    End Property
End Class

Public Class Field
    Private ReadOnly rs As Recordset
    Private ReadOnly index As Integer

    Friend Sub New(recordset As Recordset, i As Integer)
        rs = recordset
        index = i
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return rs.Columns(index)
        End Get
    End Property

    Public Property Value As Object
        Get
            Return rs.FieldValue(index)
        End Get
        Set(v As Object)
            rs.FieldValue(index) = v
        End Set
    End Property
End Class
