' Stands in for SQL Server's query engine: one session per client connection runs T-SQL batches on
' SQLite (one file per catalog, the other catalog attached under its name). Only the T-SQL forms
' that the project's SQL and the stand-ins' SQL use are rewritten (see shared/erp-tables.md, 8).
Imports Mono.Data.Sqlite

''' <summary>A result column typed as SQL Server would type it.</summary>
Public Class Col
    Public Name As String
    Public Kind As String      ' int, bigint, bit, decimal, datetime, nvarchar
    Public Size As Integer     ' nvarchar: characters, -1 = max; decimal: precision
    Public Scale As Integer
    Public Sub New(kind As String, Optional size As Integer = 0, Optional scale As Integer = 0)
        Me.Kind = kind : Me.Size = size : Me.Scale = scale
    End Sub
End Class

''' <summary>What one statement gave: columns and rows (queries), a count, or an error.</summary>
Public Class StmtResult
    Public Cols As List(Of Col)
    Public Rows As New List(Of Object())
    Public Count As Long = -1
    Public Command As Integer = 0
    Public Err As String
    Public NewCatalog As String
End Class

Public Class Session
    Implements IDisposable
    Public Shared Folder As String
    Public Shared ReadOnly Catalogs As String() = {"ERPDATA", "ERPSYSTEM"}
    ' One statement at a time over all connections: no SQLite lock waits, no interleaving.
    Private Shared ReadOnly Gate As New Object
    Private Const RX As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
    Public Catalog As String
    Public Host As String
    Private Db As SqliteConnection
    ' SCOPE_IDENTITY(): the key of the last insert into a table with an IDENTITY column, else NULL
    Private LastIdentity As String = "NULL"

    Public Sub New(catalog As String, host As String)
        Me.Host = If(host, "")
        Open(If(String.IsNullOrEmpty(catalog), "ERPDATA", catalog))
    End Sub

    Public Shared Function FileOf(cat As String) As String
        Return Path.Combine(Folder, cat & ".db")
    End Function

    Private Sub Open(cat As String)
        Dim c = Catalogs.FirstOrDefault(Function(x) String.Equals(x, cat, StringComparison.OrdinalIgnoreCase))
        If c Is Nothing Then Throw New Exception("Cannot open database """ & cat & """ requested by the login. The login failed.")
        If Db IsNot Nothing Then Db.Dispose()
        Catalog = c
        Db = New SqliteConnection("Data Source=" & FileOf(c) & ";Version=3")
        Db.Open()
        For Each o In Catalogs.Where(Function(x) x <> c)
            Using cmd = Db.CreateCommand()
                cmd.CommandText = "ATTACH DATABASE '" & FileOf(o).Replace("'", "''") & "' AS " & o
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Db IsNot Nothing Then Db.Dispose()
        Db = Nothing
    End Sub

    ''' <summary>Runs a batch; stops at the first failing statement, whose result carries Err.</summary>
    Public Function Execute(sql As String, params As Dictionary(Of String, Object)) As List(Of StmtResult)
        Dim results As New List(Of StmtResult)
        Dim lits As New List(Of String)
        Dim masked = Mask(sql, lits)
        SyncLock Gate
            For Each stmt In SplitBatch(masked)
                Dim r As New StmtResult
                results.Add(r)
                Try
                    RunOne(stmt, lits, params, r)
                Catch ex As Exception
                    ' Err holds SQLite's message text, not SQL Server's, except for messages this
                    ' class throws itself; any error ends the batch, while SQL Server runs on
                    ' after many statement errors, such as a key violation.
                    r.Err = String.Join(" ", ex.Message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(x) x <> "SQLite error").Distinct())
                    r.Cols = Nothing
                    Exit For
                End Try
            Next
        End SyncLock
        Return results
    End Function

    ' String literals become #1 n #2 and comments are dropped, so rewrites never touch literal text.
    Private Shared Function Mask(sql As String, lits As List(Of String)) As String
        Return Regex.Replace(sql, "--[^\n]*|/\*.*?\*/|N?'(?:[^']|'')*'", Function(m)
                                                                          If m.Value.StartsWith("-") OrElse m.Value.StartsWith("/") Then Return " "
                                                                          lits.Add(m.Value.TrimStart("N"c, "n"c))
                                                                          Return ChrW(1) & (lits.Count - 1) & ChrW(2)
                                                                      End Function, RX)
    End Function

    Private Shared Function Unmask(s As String, lits As List(Of String)) As String
        Return Regex.Replace(s, ChrW(1) & "(\d+)" & ChrW(2), Function(m) lits(CInt(m.Groups(1).Value)))
    End Function

    ' Statements end at ';', at GO lines, around lines holding only "use X" or "checkpoint", and
    ' before "SELECT SCOPE_IDENTITY()" / "SELECT @@IDENTITY".
    Private Shared Function SplitBatch(masked As String) As List(Of String)
        ' Statements not separated by ';' or these forms run as one, where SQL Server parses
        ' several; GO, which only client tools understand, is dropped.
        Dim marked = Regex.Replace(masked, "(?im)^\s*(use\s+\[?\w+\]?|checkpoint|go)\s*$|(?=\bselect\s+(scope_identity|@@identity)\b)",
                                   Function(m) ";" & m.Value & ";")
        Return marked.Split(";"c).Select(Function(x) x.Trim()).Where(Function(x) x <> "" AndAlso Not x.Equals("go", StringComparison.OrdinalIgnoreCase)).ToList()
    End Function

    Private Sub RunOne(stmt As String, lits As List(Of String), params As Dictionary(Of String, Object), r As StmtResult)
        Dim m = Regex.Match(stmt, "^use\s+\[?(\w+)\]?$", RX)
        If m.Success Then
            Open(m.Groups(1).Value)
            r.NewCatalog = Catalog
            Return
        End If
        ' checkpoint and SET options (NOCOUNT, IDENTITY_INSERT ...) have nothing to do on SQLite.
        If Regex.IsMatch(stmt, "^(checkpoint|set\s.*)$", RX) Then Return
        Dim s = Translate(stmt)
        Dim isQuery = Regex.IsMatch(s, "^\(*\s*(select|with)\b", RX)
        Dim verb = Regex.Match(s, "^\w+").Value.ToLowerInvariant()
        r.Command = If(isQuery, &HC1, If(verb = "insert", &HC3, If(verb = "delete", &HC4, If(verb = "update", &HC5, 0))))
        Using cmd = Db.CreateCommand()
            cmd.CommandText = Unmask(s, lits)
            For Each name In Regex.Matches(s, "@\w+").Cast(Of Match)().Select(Function(x) x.Value).Distinct()
                If params Is Nothing OrElse Not params.ContainsKey(name) Then Throw New Exception("Must declare the scalar variable """ & name & """.")
                cmd.Parameters.AddWithValue(name, ToSqlite(params(name)))
            Next
            If Not isQuery Then
                Dim n = cmd.ExecuteNonQuery()
                If r.Command <> 0 Then r.Count = n
                ' An insert into a table without IDENTITY sets SCOPE_IDENTITY() to NULL here; SQL
                ' Server keeps the scope's last identity value.
                If verb = "insert" AndAlso n > 0 Then LastIdentity = IdentityOf(s)
                Return
            End If
            Using rd = cmd.ExecuteReader()
                Dim n = rd.FieldCount
                Dim decl(n - 1) As String
                For i = 0 To n - 1
                    decl(i) = rd.GetDataTypeName(i)
                Next
                While rd.Read()
                    Dim row(n - 1) As Object
                    For i = 0 To n - 1
                        row(i) = rd.GetValue(i)
                    Next
                    r.Rows.Add(row)
                End While
                Dim items = SelectItems(s)
                If items IsNot Nothing AndAlso items.Count <> n Then items = Nothing
                r.Cols = New List(Of Col)
                For i = 0 To n - 1
                    Dim c As Col = Nothing
                    Dim name = rd.GetName(i)
                    If items IsNot Nothing Then
                        Dim am = Regex.Match(items(i), "^(.*?)\s+AS\s+\[?(\w+)\]?$", RX)
                        Dim expr = If(am.Success, am.Groups(1).Value, items(i)).Trim()
                        If Regex.IsMatch(expr, "\bAS\s+bit\s*\)(\s*END)?$", RX) Then
                            c = New Col("bit")
                        ElseIf Regex.IsMatch(expr, "^count\s*\(", RX) Then
                            c = New Col("int")
                        ElseIf Regex.IsMatch(expr, "^CAST\(\w+ AS scope_identity\)$", RX) Then
                            c = New Col("decimal", 38, 0)
                        End If
                        If Not am.Success AndAlso Not Regex.IsMatch(expr, "^(\w+\.)?\[?\w+\]?$") Then name = ""
                    End If
                    If c Is Nothing Then c = FromDecl(decl(i))
                    Dim k = i
                    If c Is Nothing Then c = Infer(r.Rows.Select(Function(x) x(k)))
                    c.Name = name
                    r.Cols.Add(c)
                Next
                r.Count = r.Rows.Count
            End Using
        End Using
    End Sub

    Private Function IdentityOf(insert As String) As String
        Dim m = Regex.Match(insert, "^INSERT\s+INTO\s+(?:(\w+)\.)?\[?(\w+)\]?", RX)
        Using cmd = Db.CreateCommand()
            cmd.CommandText = "SELECT CASE WHEN sql LIKE '%AUTOINCREMENT%' THEN last_insert_rowid() END FROM " &
                If(m.Groups(1).Success, m.Groups(1).Value, "main") & ".sqlite_master WHERE type = 'table' AND name = '" & m.Groups(2).Value & "' COLLATE NOCASE"
            Dim v = cmd.ExecuteScalar()
            Return If(v Is Nothing OrElse IsDBNull(v), "NULL", v.ToString())
        End Using
    End Function

    ''' <summary>Rewrites one (masked) T-SQL statement into SQLite's dialect.</summary>
    Private Function Translate(t As String) As String
        Dim s = t
        ' IF [NOT] EXISTS (q) SELECT a AS x ELSE SELECT b AS x  ->  one SELECT with CASE
        Dim m = Regex.Match(s, "^IF\s+(NOT\s+)?EXISTS\s*(\(.*\))\s*SELECT\s+(.*?)\s+AS\s+(\w+)\s+ELSE\s+SELECT\s+(.*?)\s+AS\s+\w+$", RX)
        If m.Success Then s = "SELECT CASE WHEN " & m.Groups(1).Value & "EXISTS " & m.Groups(2).Value & " THEN " & m.Groups(3).Value &
                                " ELSE " & m.Groups(5).Value & " END AS " & m.Groups(4).Value
        ' three-part names: the own catalog is main, the other one is attached under its name
        s = Regex.Replace(s, "\[?\b(ERPDATA|ERPSYSTEM)\]?\s*\.\s*\[?dbo\]?\s*\.\s*", Function(x) If(x.Groups(1).Value.Equals(Catalog, StringComparison.OrdinalIgnoreCase), "", x.Groups(1).Value.ToUpperInvariant() & "."), RX)
        s = Regex.Replace(s, "(?<![\w\].])\[?dbo\]?\.", "", RX)
        ' Unlike SQL Server's view, this covers only the current catalog, lists no views, has no
        ' TABLE_CATALOG column, and shows SQLite's sqlite_sequence once an AUTOINCREMENT table
        ' exists.
        s = Regex.Replace(s, "\bINFORMATION_SCHEMA\s*\.\s*TABLES\b", "(SELECT name COLLATE NOCASE AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE, 'dbo' AS TABLE_SCHEMA FROM main.sqlite_master WHERE type='table')", RX)
        m = Regex.Match(s, "^SELECT\s+(DISTINCT\s+)?TOP\s*\(?\s*(\d+)\s*\)?", RX)
        ' Only a literal count is rewritten, without PERCENT or WITH TIES; LIMIT goes at the end,
        ' so in a UNION it limits the whole result, where TOP limits the first SELECT.
        If m.Success Then s = "SELECT " & m.Groups(1).Value & s.Substring(m.Length) & " LIMIT " & m.Groups(2).Value
        If Regex.IsMatch(s, "^(CREATE|ALTER)\s+TABLE\b", RX) Then
            ' IDENTITY's seed and step are dropped: keys start at 1 and go up by 1 past the
            ' highest one used.
            s = Regex.Replace(s, "\b(int|integer|bigint)\s+IDENTITY(\s*\(\s*\d+\s*,\s*\d+\s*\))?(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?", "INTEGER PRIMARY KEY AUTOINCREMENT", RX)
            s = Regex.Replace(s, "\b(n?varchar|n?char)\s*\(\s*\d+\s*\)", "$0 COLLATE NOCASE", RX)
            s = Regex.Replace(s, "\b(n?varchar|n?char)\s*\(\s*max\s*\)|\bntext\b", "TEXT COLLATE NOCASE", RX)
            s = Regex.Replace(s, "\bDEFAULT\s+((getdate|host_name)\s*\(\s*\))", "DEFAULT ($1)", RX)
        End If
        s = Regex.Replace(s, "\bgetdate\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f','now','localtime')", RX)
        s = Regex.Replace(s, "\bhost_name\s*\(\s*\)", "'" & Host.Replace("'", "''") & "'", RX)
        ' Only a parenthesis-free argument is rewritten; YEAR(GETDATE()) is by now
        ' YEAR(strftime(...)) and reaches SQLite, which has no YEAR function, unchanged.
        s = Regex.Replace(s, "\bYEAR\s*\(([^()]*)\)", "CAST(strftime('%Y',$1) AS int)", RX)
        s = Regex.Replace(s, "\b(\w+)\s*=\s*(ROW_NUMBER\s*\(\s*\)\s*OVER\s*\([^()]*\))", "$2 AS $1", RX)
        s = Regex.Replace(s, "\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "CAST(" & LastIdentity & " AS scope_identity)", RX)
        s = Regex.Replace(s, "\bISNULL\s*\(", "IFNULL(", RX)
        ' parameter names compare without regard to case
        s = Regex.Replace(s, "@\w+", Function(x) x.Value.ToLowerInvariant())
        Return s
    End Function

    ''' <summary>The top-level select list of a SELECT, or Nothing where it can't be mapped to columns.</summary>
    Private Shared Function SelectItems(s As String) As List(Of String)
        Dim m = Regex.Match(s, "^SELECT\s+(DISTINCT\s+)?", RX)
        If Not m.Success Then Return Nothing
        Dim items As New List(Of String), depth = 0, start = m.Length, i = m.Length
        While i < s.Length
            Dim ch = s(i)
            If ch = "("c Then depth += 1
            If ch = ")"c Then depth -= 1
            If depth = 0 AndAlso ch = ","c Then items.Add(s.Substring(start, i - start)) : start = i + 1
            If depth = 0 AndAlso Regex.IsMatch(s.Substring(i, Math.Min(6, s.Length - i)), "^\bFROM\b", RegexOptions.IgnoreCase) AndAlso
               (i = 0 OrElse Not (Char.IsLetterOrDigit(s(i - 1)) OrElse s(i - 1) = "_"c)) Then Exit While
            i += 1
        End While
        items.Add(s.Substring(start, i - start))
        If items.Any(Function(x) x.Trim().EndsWith("*")) Then Return Nothing
        Return items.Select(Function(x) x.Trim()).ToList()
    End Function

    ''' <summary>The column's type from SQLite's declared type (the CREATE TABLE text), or Nothing.</summary>
    Private Shared Function FromDecl(d As String) As Col
        Dim m = Regex.Match(If(d, "").ToLowerInvariant(), "^\s*(\w+)\s*(\(\s*(\w+)\s*(,\s*(\d+))?\s*\))?")
        Dim a = m.Groups(3).Value
        Select Case m.Groups(1).Value
            ' Coarser than SQL Server: smallint and tinyint read as int, money as decimal(19,4),
            ' real and float as decimal(38,6), date types as datetime, varchar and char as
            ' nvarchar of at most 4000.
            Case "int", "integer", "smallint", "tinyint" : Return New Col("int")
            Case "bigint" : Return New Col("bigint")
            Case "bit", "boolean" : Return New Col("bit")
            Case "decimal", "numeric" : Return New Col("decimal", If(a = "", 18, CInt(a)), If(m.Groups(5).Value = "", 0, CInt(m.Groups(5).Value)))
            Case "money" : Return New Col("decimal", 19, 4)
            Case "real", "float", "double" : Return New Col("decimal", 38, 6)
            Case "datetime", "date", "smalldatetime", "datetime2" : Return New Col("datetime")
            Case "nvarchar", "varchar", "nchar", "char" : Return New Col("nvarchar", If(a = "" OrElse a = "max", -1, Math.Min(CInt(a), 4000)))
            Case "text", "ntext" : Return New Col("nvarchar", -1)
        End Select
        Return Nothing
    End Function

    ''' <summary>The type of an expression column, from its values.</summary>
    Private Shared Function Infer(values As IEnumerable(Of Object)) As Col
        Dim v = values.Where(Function(x) x IsNot Nothing AndAlso Not IsDBNull(x)).ToList()
        If v.Any(Function(x) TypeOf x Is String) Then Return New Col("nvarchar", If(v.Any(Function(x) x.ToString().Length > 4000), -1, 4000))
        If v.Any(Function(x) TypeOf x Is DateTime) Then Return New Col("datetime")
        If v.Any(Function(x) TypeOf x Is Boolean) Then Return New Col("bit")
        If v.Any(Function(x) TypeOf x Is Double OrElse TypeOf x Is Decimal OrElse TypeOf x Is Single) Then Return New Col("decimal", 38, 6)
        If v.Any(Function(x) Convert.ToDecimal(x) > Integer.MaxValue OrElse Convert.ToDecimal(x) < Integer.MinValue) Then Return New Col("bigint")
        Return New Col("int")
    End Function

    Private Shared Function ToSqlite(v As Object) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        ' A fractional decimal reaches SQLite as a double, keeping about 15 to 17 significant
        ' digits, where SQL Server stores decimal exactly.
        If TypeOf v Is Decimal Then Return If(Decimal.Truncate(v) = v AndAlso Math.Abs(v) < 1.0E+18D, CLng(v), CDbl(v))
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        If TypeOf v Is Guid Then Return v.ToString()
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
        Return v
    End Function
End Class
