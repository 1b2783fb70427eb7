' A stand-in for Microsoft SQL Server, for this project's development and tests only.
' It listens on 127.0.0.1, speaks the part of the TDS protocol (MS-TDS 7.x) that Mono's managed
' System.Data.SqlClient uses (PRELOGIN without encryption, LOGIN7, SQL batch, RPC sp_executesql with
' typed parameters, attention), and runs every statement in SQLite through Microsoft.Data.Sqlite,
' after mapping the few T-SQL forms the site uses. Columns come back typed as SQL Server types them.
'
' Start: dotnet run --project stubs/SqlServer -- --port 14330 --db data.db --schema site/App_Data/schema.sql [more.sql ...]
' The schema runs only when the database file is new; the further .sql files run at every start
' (scripts may separate batches with GO lines). Then it prints "listening on 127.0.0.1:<port>".

Module Program
    Public DbPath As String
    ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Function Main(args As String()) As Integer
        Dim port = 14330, schema As String = Nothing, scripts As New List(Of String)
        Dim i = 0
        While i < args.Length
            Select Case args(i)
                Case "--port" : i += 1 : port = Integer.Parse(args(i))
                Case "--db" : i += 1 : DbPath = args(i)
                Case "--schema" : i += 1 : schema = args(i)
                Case Else : scripts.Add(args(i))
            End Select
            i += 1
        End While
        If DbPath Is Nothing Then
            Console.Error.WriteLine("usage: SqlServer --port N --db FILE.db [--schema schema.sql] [more.sql ...]")
            Return 2
        End If
        Dim isNew = Not File.Exists(DbPath)
        If isNew AndAlso schema IsNot Nothing Then scripts.Insert(0, schema)
        Try
            Using db = OpenDb()
                For Each f In scripts
                    For Each batch In Regex.Split(File.ReadAllText(f), "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                        Dim changes As Integer
                        RunSql(db, batch, Nothing, changes)
                    Next
                    Console.WriteLine("ran " & f)
                Next
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("script failed: " & ex.Message)
            If isNew Then File.Delete(DbPath)
            Return 1
        End Try
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Dim spid = 50
        Do
            Dim client = listener.AcceptTcpClient()
            spid += 1
            Dim session As New Session(client, spid)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    Function OpenDb() As SqliteConnection
        Dim c As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = DbPath, .Pooling = False}.ToString())
        c.Open()
        Using cmd = c.CreateCommand()
            cmd.CommandText = "PRAGMA journal_mode=WAL"
            cmd.ExecuteNonQuery()
        End Using
        Return c
    End Function

    ' ---------------------------------------------------------------- SQL
    Class ResultSet
        Public Names As String(), Kinds As String(), Rows As New List(Of Object())
    End Class

    ' Runs a T-SQL batch; returns its result sets and (ByRef) the rows changed, -1 when none.
    Function RunSql(db As SqliteConnection, tsql As String, params As Dictionary(Of String, Object), ByRef changes As Integer) As List(Of ResultSet)
        Dim sets As New List(Of ResultSet)
        changes = -1
        Dim sql = Translate(tsql)
        If sql.Trim() = "" Then Return sets
        Using cmd = db.CreateCommand()
            cmd.CommandText = sql
            If params IsNot Nothing Then
                For Each m As Match In Regex.Matches(sql, "(?<!@)@\w+")
                    If params.ContainsKey(m.Value) AndAlso Not cmd.Parameters.Contains(m.Value) Then cmd.Parameters.AddWithValue(m.Value, ToSqlite(params(m.Value)))
                Next
            End If
            Using r = cmd.ExecuteReader()
                Do
                    If r.FieldCount > 0 Then
                        Dim rs As New ResultSet With {.Names = New String(r.FieldCount - 1) {}, .Kinds = New String(r.FieldCount - 1) {}}
                        Dim decls(r.FieldCount - 1) As String
                        For k = 0 To r.FieldCount - 1
                            rs.Names(k) = r.GetName(k)
                            Try
                                decls(k) = r.GetDataTypeName(k)
                            Catch ex As Exception
                                decls(k) = ""
                            End Try
                        Next
                        While r.Read()
                            Dim row(r.FieldCount - 1) As Object
                            r.GetValues(row)
                            rs.Rows.Add(row)
                        End While
                        For k = 0 To r.FieldCount - 1
                            rs.Kinds(k) = KindOf(decls(k), rs.Names(k), rs.Rows, k)
                            If rs.Names(k) = "last_insert_rowid()" Then rs.Names(k) = "" ' SELECT @@IDENTITY has no column name
                        Next
                        sets.Add(rs)
                    End If
                Loop While r.NextResult()
                changes = r.RecordsAffected
            End Using
        End Using
        Return sets
    End Function

    Function ToSqlite(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
        Return v
    End Function

    ' The SQL Server type of a result column: from the column's declared type (SQLite's decltype),
    ' else (expressions, which SQLite reports by value as INTEGER/REAL/TEXT/BLOB) from the values.
    Function KindOf(decl As String, name As String, rows As List(Of Object()), k As Integer) As String
        If decl <> "INTEGER" AndAlso decl <> "REAL" AndAlso decl <> "TEXT" AndAlso decl <> "BLOB" AndAlso decl <> "" Then
            Select Case decl.Trim("["c, "]"c, " "c).ToLowerInvariant()
                Case "int", "integer" : Return "int"
                Case "bigint" : Return "bigint"
                Case "bit" : Return "bit"
                Case "float" : Return "float"
                Case "datetime" : Return "datetime"
                Case Else : Return "nvarchar"
            End Select
        End If
        If name = "last_insert_rowid()" Then Return "numeric" ' @@IDENTITY is numeric(38,0) in SQL Server
        ' For computed columns, the type is guessed from the returned values. An expression column
        ' whose values are all NULL, or that returns no rows, is sent as nvarchar. SQL Server
        ' instead types an expression from the expression itself.
        Dim ranks = {"int", "bigint", "float", "nvarchar"}, rank = -1, dates = True
        For Each row In rows
            Dim v = row(k), r As Integer
            If TypeOf v Is DBNull Then Continue For
            If TypeOf v Is Long Then
                r = If(CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue, 0, 1)
            ElseIf TypeOf v Is Double Then
                r = 2
            Else
                r = 3
                dates = dates AndAlso Regex.IsMatch(Convert.ToString(v), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$")
            End If
            rank = Math.Max(rank, r)
        Next
        ' Text in the stand-in's own date format (a DateTime parameter) is a datetime.
        If rank = 3 AndAlso dates Then Return "datetime"
        Return If(rank < 0, "nvarchar", ranks(rank))
    End Function

    ' Maps the T-SQL forms the site and its scripts use to SQLite. String literals and comments are
    ' left alone; N'..' loses its N.
    Function Translate(tsql As String) As String
        Dim sb As New StringBuilder, code As New StringBuilder, i = 0
        Dim flush = Sub()
                        sb.Append(MapCode(code.ToString()))
                        code.Clear()
                    End Sub
        While i < tsql.Length
            Dim c = tsql(i), j As Integer
            If c = "'"c Then
                If code.Length > 0 AndAlso Char.ToUpperInvariant(code(code.Length - 1)) = "N"c AndAlso
                   (code.Length = 1 OrElse Not (Char.IsLetterOrDigit(code(code.Length - 2)) OrElse code(code.Length - 2) = "_"c)) Then code.Length -= 1
                flush()
                j = i + 1
                While j < tsql.Length
                    If tsql(j) = "'"c Then
                        If j + 1 < tsql.Length AndAlso tsql(j + 1) = "'"c Then j += 1 Else Exit While
                    End If
                    j += 1
                End While
                sb.Append(tsql, i, Math.Min(j + 1, tsql.Length) - i)
                i = j + 1
            ElseIf c = "-"c AndAlso i + 1 < tsql.Length AndAlso tsql(i + 1) = "-"c Then
                flush()
                j = tsql.IndexOf(ControlChars.Lf, i)
                If j < 0 Then j = tsql.Length - 1
                sb.Append(tsql, i, j + 1 - i)
                i = j + 1
            ElseIf c = "/"c AndAlso i + 1 < tsql.Length AndAlso tsql(i + 1) = "*"c Then
                flush()
                j = tsql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                j = If(j < 0, tsql.Length, j + 2)
                sb.Append(tsql, i, j - i)
                i = j
            ElseIf c = "["c Then
                j = tsql.IndexOf("]"c, i)
                If j < 0 Then j = tsql.Length - 1
                code.Append(tsql, i, j + 1 - i)
                i = j + 1
            Else
                code.Append(c)
                i += 1
            End If
        End While
        flush()
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' SQLite's COLLATE NOCASE folds only ASCII letters, so non-ASCII text compares
    ''' case-sensitively here, unlike SQL Server's case-insensitive collations.
    ''' </summary>
    Function MapCode(s As String) As String
        Const ignoreCase = RegexOptions.IgnoreCase
        s = Regex.Replace(s, "\[dbo\]\s*\.\s*|\bdbo\s*\.\s*", "", ignoreCase)
        s = Regex.Replace(s, "@@IDENTITY\b|\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()", ignoreCase)
        ' INT IDENTITY(1,1) keys become SQLite autoincrement keys (the type must be spelled "integer").
        s = Regex.Replace(s, "\[?(?:big)?int\]?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(?:\s+NOT\s+NULL)?(?:\s+PRIMARY\s+KEY)?(?:\s+(?:NON)?CLUSTERED)?", "integer PRIMARY KEY AUTOINCREMENT", ignoreCase)
        ' Text columns compare case-insensitively, as under SQL Server's default collation.
        s = Regex.Replace(s, "(?<=[(,]\s*(?:\[[^\]]+\]|\w+)\s+)\[?(?:n?varchar|n?char|n?text)\]?(?:\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", ignoreCase)
        Return s
    End Function

    ' ---------------------------------------------------------------- TDS
    ' Token stream writer (little-endian, UCS-2 strings).
    Class TokenWriter
        Inherits BinaryWriter
        Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' SQL_Latin1_General_CP1_CI_AS
        Sub New()
            MyBase.New(New MemoryStream())
        End Sub
        Function ToArray() As Byte()
            Flush()
            Return CType(BaseStream, MemoryStream).ToArray()
        End Function
        Sub BVarChar(s As String)
            Write(CByte(s.Length)) : Write(Encoding.Unicode.GetBytes(s))
        End Sub
        Sub USVarChar(s As String)
            Write(CUShort(s.Length)) : Write(Encoding.Unicode.GetBytes(s))
        End Sub
        Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
            Write(token) : Write(CUShort(status)) : Write(CUShort(curCmd)) : Write(count)
        End Sub
        Sub EnvChange(type As Byte, newValue As String, oldValue As String)
            Write(CByte(&HE3)) : Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length))) : Write(type)
            BVarChar(newValue) : BVarChar(oldValue)
        End Sub
        Sub ErrorToken(number As Integer, message As String)
            If message.Length > 4000 Then message = message.Substring(0, 4000)
            Const server = "SqlServerStandIn"
            Write(CByte(&HAA)) : Write(CUShort(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * server.Length + 1 + 4))
            Write(number) : Write(CByte(1)) : Write(CByte(16)) : USVarChar(message) : BVarChar(server) : BVarChar("") : Write(1)
        End Sub
        Sub ColMetadata(rs As ResultSet)
            Write(CByte(&H81)) : Write(CUShort(rs.Names.Length))
            For k = 0 To rs.Names.Length - 1
                Write(0UI) : Write(CUShort(1)) ' user type, flags (nullable)
                Select Case rs.Kinds(k)
                    Case "int" : Write(New Byte() {&H26, 4})
                    Case "bigint" : Write(New Byte() {&H26, 8})
                    Case "bit" : Write(New Byte() {&H68, 1})
                    Case "float" : Write(New Byte() {&H6D, 8})
                    Case "datetime" : Write(New Byte() {&H6F, 8})
                    Case "numeric" : Write(New Byte() {&H6C, 17, 38, 0})
                    Case "nvarchar" : Write(CByte(&HE7)) : Write(CUShort(8000)) : Write(Collation)
                End Select
                Dim name = rs.Names(k)
                BVarChar(If(name.Length > 128, name.Substring(0, 128), name))
            Next
        End Sub

        Sub Row(rs As ResultSet, row As Object())
            Write(CByte(&HD1))
            For k = 0 To row.Length - 1
                Dim v = row(k), kind = rs.Kinds(k)
                If TypeOf v Is DBNull Then
                    If kind = "nvarchar" Then Write(&HFFFFUS) Else Write(CByte(0))
                    Continue For
                End If
                Select Case kind
                    Case "int" : Write(CByte(4)) : Write(Convert.ToInt32(v, Inv))
                    Case "bigint" : Write(CByte(8)) : Write(Convert.ToInt64(v, Inv))
                    Case "bit" : Write(CByte(1)) : Write(CByte(If(ToBool(v), 1, 0)))
                    Case "float" : Write(CByte(8)) : Write(Convert.ToDouble(v, Inv))
                    Case "datetime"
                        Dim d = If(TypeOf v Is String, DateTime.Parse(CStr(v), Inv, DateTimeStyles.AllowWhiteSpaces), Convert.ToDateTime(v, Inv))
                        Dim days = (d.Date - New DateTime(1900, 1, 1)).Days
                        Dim ticks = CInt(Math.Round(d.TimeOfDay.Ticks / 10000.0 * 0.3))
                        If ticks >= 25920000 Then days += 1 : ticks = 0
                        Write(CByte(8)) : Write(days) : Write(ticks)
                    Case "numeric"
                        Dim n = Convert.ToInt64(v, Inv)
                        Write(CByte(17)) : Write(CByte(If(n < 0, 0, 1))) : Write(CULng(Math.Abs(n))) : Write(0UL)
                    Case "nvarchar"
                        Dim b = Encoding.Unicode.GetBytes(ToText(v))
                        Write(CUShort(Math.Min(b.Length, 65534))) : Write(b, 0, Math.Min(b.Length, 65534))
                End Select
            Next
        End Sub
    End Class

    Function ToBool(v As Object) As Boolean
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            Return s = "1" OrElse s.Equals("true", StringComparison.OrdinalIgnoreCase)
        End If
        Return Convert.ToDouble(v, Inv) <> 0
    End Function

    Function ToText(v As Object) As String
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
        Return Convert.ToString(v, Inv)
    End Function

    ' One client connection, on its own thread, with its own SQLite connection (so @@IDENTITY is per connection).
    Class Session
        ReadOnly client As TcpClient, spid As Integer
        Dim stream As NetworkStream, db As SqliteConnection, packetSize As Integer = 4096

        Sub New(client As TcpClient, spid As Integer)
            Me.client = client : Me.spid = spid
        End Sub

        Sub Run()
            Try
                stream = client.GetStream()
                Do
                    Dim type As Byte
                    Dim msg = ReadMessage(type)
                    If msg Is Nothing Then Exit Do
                    Select Case type
                        Case &H12 : Send(PreloginReply())
                        Case &H10 : Send(LoginReply(msg))
                        Case &H1
                            Dim skip = BitConverter.ToInt32(msg, 0) ' ALL_HEADERS
                            Send(Execute(Encoding.Unicode.GetString(msg, skip, msg.Length - skip), Nothing, False))
                        Case &H3 : Send(Rpc(msg))
                        Case &H6
                            Dim w As New TokenWriter
                            ' The acknowledgement is sent without stopping anything. Each request
                            ' on this connection has already finished on this thread before the
                            ' attention message is read, whereas SQL Server cancels the running
                            ' request.
                            w.Done(&HFD, &H20, 0, 0) ' attention acknowledged
                            Send(w.ToArray())
                        Case Else
                            Dim w As New TokenWriter
                            w.ErrorToken(50000, "TDS message type " & type & " is not supported by this stand-in.")
                            w.Done(&HFD, 2, 0, 0)
                            Send(w.ToArray())
                    End Select
                Loop
            Catch ex As IOException
            Catch ex As SocketException
            Catch ex As Exception
                Console.Error.WriteLine("connection " & spid & ": " & ex.ToString())
            Finally
                If db IsNot Nothing Then db.Dispose()
                client.Close()
            End Try
        End Sub

        Function ReadMessage(ByRef type As Byte) As Byte()
            Dim ms As New MemoryStream, hdr(7) As Byte
            Do
                If Not ReadFull(hdr, 8) Then Return Nothing
                type = hdr(0)
                Dim len = hdr(2) * 256 + hdr(3) - 8
                Dim body(len - 1) As Byte
                If Not ReadFull(body, len) Then Return Nothing
                ms.Write(body, 0, len)
                If (hdr(1) And 1) <> 0 Then Return ms.ToArray()
            Loop
        End Function

        Function ReadFull(buf As Byte(), count As Integer) As Boolean
            Dim got = 0
            While got < count
                Dim n = stream.Read(buf, got, count - got)
                If n <= 0 Then Return False
                got += n
            End While
            Return True
        End Function

        Sub Send(payload As Byte())
            Dim max = packetSize - 8, off = 0, id = 1
            Do
                Dim n = Math.Min(max, payload.Length - off)
                Dim pkt(n + 7) As Byte
                pkt(0) = 4 : pkt(1) = CByte(If(off + n >= payload.Length, 1, 0))
                pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And 255)
                pkt(4) = CByte(spid >> 8) : pkt(5) = CByte(spid And 255) : pkt(6) = CByte(id And 255)
                Array.Copy(payload, off, pkt, 8, n)
                stream.Write(pkt, 0, pkt.Length)
                off += n : id += 1
            Loop Until off >= payload.Length
        End Sub

        Function PreloginReply() As Byte()
            ' VERSION 16.0.1000, ENCRYPTION = not supported, INSTOPT, THREADID (empty), MARS off
            Dim opts As Byte()() = {New Byte() {16, 0, 3, 232, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
            Dim head As New List(Of Byte), data As New List(Of Byte), off = opts.Length * 5 + 1
            For k = 0 To opts.Length - 1
                head.AddRange({CByte(k), CByte(off >> 8), CByte(off And 255), 0, CByte(opts(k).Length)})
                data.AddRange(opts(k))
                off += opts(k).Length
            Next
            head.Add(&HFF)
            head.AddRange(data)
            Return head.ToArray()
        End Function

        ''' <summary>
        ''' Any login is accepted, because LoginReply never reads the user name or password in the
        ''' LOGIN7 message; SQL Server rejects a wrong login.
        ''' </summary>
        Function LoginReply(msg As Byte()) As Byte()
            ' The database name is only echoed back in the ENVCHANGE. Every name, and none (then
            ' reported as master), opens the same DbPath file, unlike SQL Server, where each name
            ' is a separate database.
            Dim dbOff = BitConverter.ToUInt16(msg, 68), dbLen = BitConverter.ToUInt16(msg, 70)
            Dim dbName = If(dbLen > 0, Encoding.Unicode.GetString(msg, dbOff, dbLen * 2), "master")
            Dim wanted = BitConverter.ToInt32(msg, 8)
            If wanted >= 512 AndAlso wanted <= 32767 Then packetSize = wanted
            Dim w As New TokenWriter
            Try
                db = OpenDb()
            Catch ex As Exception
                w.ErrorToken(4060, "Cannot open database: " & ex.Message)
                w.Done(&HFD, 2, 0, 0)
                Return w.ToArray()
            End Try
            w.EnvChange(1, dbName, "master")
            w.Write(CByte(&HE3)) : w.Write(CUShort(8)) : w.Write(CByte(7)) : w.Write(CByte(5)) : w.Write(TokenWriter.Collation) : w.Write(CByte(0))
            w.EnvChange(2, "us_english", "")
            Const prog = "Microsoft SQL Server"
            w.Write(CByte(&HAD)) : w.Write(CUShort(1 + 4 + 1 + 2 * prog.Length + 4))
            w.Write(CByte(1)) : w.Write(New Byte() {&H74, 0, 0, 4}) : w.BVarChar(prog) : w.Write(New Byte() {16, 0, 3, 232})
            w.EnvChange(4, packetSize.ToString(Inv), "4096")
            w.Done(&HFD, 0, 0, 0)
            Return w.ToArray()
        End Function

        ' Runs a batch; inProc = inside an RPC (DONEINPROC tokens, then RETURNSTATUS and DONEPROC).
        Function Execute(sql As String, params As Dictionary(Of String, Object), inProc As Boolean) As Byte()
            Dim w As New TokenWriter, doneToken As Byte = If(inProc, CByte(&HFF), CByte(&HFD))
            Try
                Dim changes As Integer
                Dim sets = RunSql(db, sql, params, changes)
                Dim lastDoneStatusPos = -1L
                For Each rs In sets
                    w.ColMetadata(rs)
                    For Each row In rs.Rows
                        w.Row(rs, row)
                    Next
                    w.Flush() : lastDoneStatusPos = w.BaseStream.Position + 1
                    w.Done(doneToken, &H11, &HC1, rs.Rows.Count) ' MORE | COUNT, SELECT
                Next
                If changes >= 0 Then
                    w.Done(doneToken, If(inProc, &H11, &H10), &HC3, changes)
                ElseIf Not inProc AndAlso lastDoneStatusPos >= 0 Then
                    w.Flush() : w.BaseStream.Position = lastDoneStatusPos : w.Write(CUShort(&H10)) : w.Flush() : w.BaseStream.Seek(0, SeekOrigin.End)
                ElseIf Not inProc Then
                    w.Done(doneToken, 0, 0, 0)
                End If
                If inProc Then
                    w.Write(CByte(&H79)) : w.Write(0) ' RETURNSTATUS 0
                    w.Done(&HFE, 0, &HE0, 0)
                End If
            Catch ex As Exception
                w = New TokenWriter
                ' Every failure is error number 50000 with SQLite's message, where SQL Server
                ' would give its own number for the case, such as a duplicate key.
                w.ErrorToken(50000, ex.Message)
                w.Done(If(inProc, CByte(&HFE), CByte(&HFD)), 2, 0, 0)
            End Try
            Return w.ToArray()
        End Function

        Function Rpc(msg As Byte()) As Byte()
            Dim r As New BinaryReader(New MemoryStream(msg))
            r.ReadBytes(r.ReadInt32() - 4) ' ALL_HEADERS
            Dim nameLen = r.ReadUInt16(), proc As String
            If nameLen = &HFFFF Then
                Dim id = r.ReadUInt16()
                ' Only procedure id 10 (sp_executesql) can run. Any other stored procedure, by id
                ' or by name, gets the could-not-find error at the check below, where SQL Server
                ' would run it.
                proc = If(id = 10, "sp_executesql", "procedure id " & id)
            Else
                proc = Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2))
            End If
            r.ReadUInt16() ' option flags
            Dim values As New List(Of KeyValuePair(Of String, Object))
            Try
                While r.BaseStream.Position < r.BaseStream.Length
                    Dim b = r.ReadByte()
                    If b = &H80 OrElse b = &HFF OrElse b = &HFE Then Exit While ' next RPC in the batch: not supported
                    Dim name = Encoding.Unicode.GetString(r.ReadBytes(b * 2))
                    r.ReadByte() ' status flags
                    values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
                End While
            Catch ex As Exception
                Return Failure("Cannot read RPC parameters: " & ex.Message)
            End Try
            If Not proc.TrimEnd("]"c).EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
                Return Failure("Could not find stored procedure '" & proc & "'.")
            End If
            Dim params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            ' values(1), the parameter declaration string, is skipped. SQL Server checks the
            ' passed parameters against that declaration; this stub does not.
            For k = 2 To values.Count - 1
                Dim n = values(k).Key
                params(If(n.StartsWith("@"), n, "@" & n)) = values(k).Value
            Next
            Return Execute(Convert.ToString(values(0).Value), params, True)
        End Function

        Function Failure(message As String) As Byte()
            Dim w As New TokenWriter
            w.ErrorToken(50000, message)
            w.Done(&HFE, 2, 0, 0)
            Return w.ToArray()
        End Function

        ' Reads a parameter's TYPE_INFO and value.
        Shared Function ReadValue(r As BinaryReader) As Object
            Dim t = r.ReadByte()
            Select Case t
                Case &H38 : Return r.ReadInt32()          ' int
                Case &H7F : Return r.ReadInt64()          ' bigint
                Case &H32 : Return r.ReadByte() <> 0      ' bit
                Case &H3E : Return r.ReadDouble()         ' float
                Case &H3D : Return SqlDateTime(r.ReadInt32(), r.ReadInt32())
                Case &H26, &H68, &H6D, &H6F ' INTN, BITN, FLTN, DATETIMN
                    r.ReadByte()
                    Dim len = r.ReadByte()
                    If len = 0 Then Return DBNull.Value
                    Select Case t
                        Case &H26 : Return If(len = 4, CObj(r.ReadInt32()), r.ReadInt64())
                        Case &H68 : Return r.ReadByte() <> 0
                        Case &H6D : Return r.ReadDouble()
                        Case Else
                            If len = 4 Then Return New DateTime(1900, 1, 1).AddDays(r.ReadUInt16()).AddMinutes(r.ReadUInt16())
                            Return SqlDateTime(r.ReadInt32(), r.ReadInt32())
                    End Select
                Case &HE7, &HA7, &HEF, &HAF ' nvarchar, varchar, nchar, char
                    r.ReadUInt16() : r.ReadBytes(5) ' max length, collation
                    Dim len = r.ReadUInt16()
                    If len = &HFFFF Then Return DBNull.Value
                    Dim bytes = r.ReadBytes(len)
                    If t = &HA7 OrElse t = &HAF Then Return Encoding.Latin1.GetString(bytes)
                    Return Encoding.Unicode.GetString(bytes)
                Case Else
                    ' Parameter types not listed here, such as decimal, uniqueidentifier or
                    ' varbinary, are rejected, though SQL Server accepts them.
                    Throw New NotSupportedException("parameter type 0x" & t.ToString("X2"))
            End Select
        End Function

        Shared Function SqlDateTime(days As Integer, ticks As Integer) As DateTime
            Return New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Floor(ticks / 0.3 + 0.5))
        End Function
    End Class
End Module
