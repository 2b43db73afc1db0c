' Stand-in for Microsoft SQL Server (see Program.vb): one client connection, speaking TDS 7.4
' (PRELOGIN, LOGIN7, SQL batch, RPC sp_executesql) and running its SQL on the catalog's SQLite file.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Serves one TDS client connection. Run reads each request message and answers it: prelogin, then
''' login, then SQL batches and RPC calls. Batches and sp_executesql calls run their SQL on a SQLite
''' connection opened for the named catalog, with an attached in-memory sys schema. Every reply goes
''' out as tabular packets sized by the packet size agreed at login.
''' </summary>
Friend Class Session
    Private Const KInt = 1, KBig = 2, KFloat = 3, KDec = 4, KBit = 5, KDate = 6, KText = 7, KBin = 8

    Private ReadOnly client As TcpClient
    Private ReadOnly net As NetworkStream
    Friend ReadOnly Spid As Integer
    Friend Catalog As String = "master"
    Friend Login As String = ""
    Friend Host As String = ""
    Friend App As String = ""
    Private db As SqliteConnection
    Private packetSize As Integer = 4096
    Private packetId As Integer

    Sub New(c As TcpClient, id As Integer)
        client = c
        net = c.GetStream()
        Spid = id
    End Sub

    Sub Run()
        Try
            Do
                Dim type As Integer
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Send(PreloginReply())
                    Case &H10 : LoginReply(msg)
                    Case &H1 : Send(Execute(Encoding.Unicode.GetString(msg, Headers(msg), msg.Length - Headers(msg)), Nothing))
                    Case &H3 : Send(Rpc(msg))
                    Case &H6
                        Dim o As New TdsWriter
                        o.Done(&H20, 0)
                        Send(o.ToArray())
                    Case Else : Send(ErrorReply(50000, "TDS request type " & type & " is not supported by the SQL Server stand-in."))
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("connection " & Spid & ": " & ex.ToString())
        Finally
            SyncLock Sessions
                Sessions.Remove(Me)
            End SyncLock
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>Length of the ALL_HEADERS block that starts batches and RPCs.</summary>
    Private Shared Function Headers(m As Byte()) As Integer
        Return BitConverter.ToInt32(m, 0)
    End Function

    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim all As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFull(header) Then Return Nothing
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFull(body) Then Return Nothing
            all.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return all.ToArray()
    End Function

    Private Function ReadFull(buf As Byte()) As Boolean
        Dim got = 0
        While got < buf.Length
            Dim n = net.Read(buf, got, buf.Length - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Sends a tabular response (type 4) split into packets of the negotiated size.</summary>
    Private Sub Send(data As Byte())
        Dim pos = 0
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim p(n + 7) As Byte
            p(0) = 4
            p(1) = If(pos + n >= data.Length, 1, 0)
            p(2) = CByte((n + 8) >> 8)
            p(3) = CByte((n + 8) And 255)
            p(4) = CByte((Spid >> 8) And 255)
            p(5) = CByte(Spid And 255)
            packetId = (packetId + 1) And 255
            p(6) = CByte(packetId)
            Array.Copy(data, pos, p, 8, n)
            net.Write(p, 0, p.Length)
            pos += n
        Loop Until pos >= data.Length
    End Sub

    ''' <summary>VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS.</summary>
    Private Shared Function PreloginReply() As Byte()
        Dim data As Byte()() = {New Byte() {12, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim o As New MemoryStream
        Dim offset = data.Length * 5 + 1
        For i = 0 To data.Length - 1
            o.Write(New Byte() {CByte(i), CByte(offset >> 8), CByte(offset And 255), 0, CByte(data(i).Length)}, 0, 5)
            offset += data(i).Length
        Next
        o.WriteByte(&HFF)
        For Each d In data
            o.Write(d, 0, d.Length)
        Next
        Return o.ToArray()
    End Function

    ''' <summary>Takes any SQL login; opens the catalog asked for (master when none).</summary>
    Private Sub LoginReply(m As Byte())
        ' Only host, login name, application and database are read from LOGIN7, and credentials
        ' are never checked; SQL Server rejects a login it cannot verify.
        Dim field = Function(off As Integer) Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, off), BitConverter.ToUInt16(m, off + 2) * 2)
        Host = field(36)
        Login = field(40)
        App = field(48)
        Dim database = field(68)
        Dim o As New TdsWriter
        Try
            OpenCatalog(If(database = "", "master", database))
        Catch ex As Exception
            Send(ErrorReply(4060, "Cannot open database """ & database & """ requested by the login. " & ex.Message))
            Return
        End Try
        Dim size = BitConverter.ToInt32(m, 8)
        If size < 512 OrElse size > 32767 Then size = 4096
        o.EnvChange(1, Catalog, "master")
        Dim coll As New TdsWriter
        coll.U8(7)
        coll.U8(5)
        coll.Write(TdsWriter.Collation)
        coll.U8(0)
        o.Token(&HE3, coll)
        o.EnvChange(2, "us_english", "")
        o.EnvChange(4, size.ToString(), packetSize.ToString())
        Dim ack As New TdsWriter
        ack.U8(1)
        ack.Write(New Byte() {&H74, 0, 0, 4})
        ack.BVarChar("SQL Server stand-in")
        ack.Write(New Byte() {12, 0, 7, 208})
        o.Token(&HAD, ack)
        o.Done(0, 0)
        Send(o.ToArray())
        packetSize = size
        SyncLock Sessions
            Sessions.Add(Me)
        End SyncLock
    End Sub

    Private Sub OpenCatalog(name As String)
        Dim file As String = Nothing
        Dim isNew = False
        If Not name.Equals("master", StringComparison.OrdinalIgnoreCase) Then
            If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse name.Contains("\") OrElse name.StartsWith(".") Then
                Throw New ArgumentException("Invalid catalog name.")
            End If
            file = Directory.GetFiles(DataFolder, "*.db").FirstOrDefault(Function(f) Path.GetFileNameWithoutExtension(f).Equals(name, StringComparison.OrdinalIgnoreCase))
            ' A catalog with no file becomes a new file built from schema.sql, both at login and
            ' on USE. SQL Server instead refuses a database that does not exist.
            If file Is Nothing Then
                file = Path.Combine(DataFolder, name & ".db")
                isNew = True
            End If
        End If
        Dim c As New SqliteConnection("Data Source=" & If(file, ":memory:") & ";Version=3")
        c.Open()
        RunSql(c, "PRAGMA busy_timeout=10000; ATTACH DATABASE ':memory:' AS sys; " &
               "CREATE TABLE sys.sysprocesses (spid INT, dbid INT, loginame NVARCHAR(128), hostname NVARCHAR(128), program_name NVARCHAR(128), status NVARCHAR(30))")
        If isNew Then RunSql(c, IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")))
        If db IsNot Nothing Then db.Dispose()
        db = c
        Catalog = If(file Is Nothing, "master", Path.GetFileNameWithoutExtension(file))
        CatalogId(Catalog)
    End Sub

    Private Shared Sub RunSql(c As SqliteConnection, sql As String)
        Using cmd = c.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The live connections of this server, for queries on sys.sysprocesses.</summary>
    Private Sub FillSysprocesses()
        RunSql(db, "DELETE FROM sys.sysprocesses")
        Using cmd = db.CreateCommand()
            cmd.CommandText = "INSERT INTO sys.sysprocesses VALUES (@spid, @dbid, @login, @host, @app, @status)"
            SyncLock Sessions
                For Each s In Sessions
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@spid", s.Spid)
                    cmd.Parameters.AddWithValue("@dbid", CatalogId(s.Catalog))
                    cmd.Parameters.AddWithValue("@login", s.Login)
                    cmd.Parameters.AddWithValue("@host", s.Host)
                    cmd.Parameters.AddWithValue("@app", s.App)
                    cmd.Parameters.AddWithValue("@status", If(s Is Me, "runnable", "sleeping"))
                    cmd.ExecuteNonQuery()
                Next
            End SyncLock
        End Using
    End Sub

    ''' <summary>RPC: sp_executesql (statement, declarations, values); sp_reset_connection.</summary>
    Private Function Rpc(m As Byte()) As Byte()
        Try
            Dim r As New TdsReader(m, Headers(m))
            Dim nameLen = r.U16()
            Dim proc = If(nameLen = &HFFFF, "#" & r.U16(), r.Chars(nameLen))
            r.U16()
            Dim values As New List(Of KeyValuePair(Of String, Object))
            While r.Pos < m.Length
                Dim name = r.Chars(r.U8())
                r.U8()
                values.Add(New KeyValuePair(Of String, Object)(name, r.Value()))
            End While
            If proc = "#10" OrElse proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Return Execute(values(0).Value.ToString(), values.Skip(2))
            End If
            If proc.EndsWith("sp_reset_connection", StringComparison.OrdinalIgnoreCase) Then
                ' Only a DONE is sent and no session state is reset. SQL Server's
                ' sp_reset_connection clears state such as temporary tables.
                Dim o As New TdsWriter
                o.Done(0, 0)
                Return o.ToArray()
            End If
            ' Only sp_executesql, by name or id 10, and sp_reset_connection are answered. Every
            ' other procedure, including SQL Server's own system procedures, gets error 2812.
            Return ErrorReply(2812, "Could not find stored procedure '" & proc & "'.")
        Catch ex As Exception
            Return ErrorReply(50000, ex.Message)
        End Try
    End Function

    Private Shared Function ErrorReply(number As Integer, message As String) As Byte()
        Dim o As New TdsWriter
        o.ErrorToken(number, message)
        o.Done(2, 0)
        Return o.ToArray()
    End Function

    ''' <summary>Runs T-SQL on SQLite: result sets as COLMETADATA/ROW, counts as DONE, errors as ERROR.</summary>
    Private Function Execute(sql As String, params As IEnumerable(Of KeyValuePair(Of String, Object))) As Byte()
        Dim o As New TdsWriter
        Try
            ' The batch goes to SQLite as written, apart from USE, SET and N'' prefixes. T-SQL
            ' that SQLite does not understand fails here, where SQL Server would run it.
            Dim use = Regex.Match(sql, "^\s*USE\s+\[?([^\]\s;]+)\]?\s*;?\s*$", RegexOptions.IgnoreCase)
            If use.Success Then
                Dim old = Catalog
                OpenCatalog(use.Groups(1).Value)
                o.EnvChange(1, Catalog, old)
                o.Done(0, 0)
                Return o.ToArray()
            End If
            ' Session settings SQLite has no use for.
            If Regex.IsMatch(sql, "^\s*(SET\s+\w+\s+(ON|OFF)\s*;?\s*)+$", RegexOptions.IgnoreCase) Then
                o.Done(0, 0)
                Return o.ToArray()
            End If
            sql = Regex.Replace(sql, "(?<![\w'])N'", "'")
            If sql.IndexOf("sysprocesses", StringComparison.OrdinalIgnoreCase) >= 0 Then FillSysprocesses()
            Using cmd = db.CreateCommand()
                cmd.CommandText = sql
                If params IsNot Nothing Then
                    For Each p In params
                        cmd.Parameters.Add(New SqliteParameter(p.Key, ToSqlite(p.Value)))
                    Next
                End If
                Dim hadRows = False
                Dim affected As Integer
                Using rd = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then
                            WriteResult(o, rd)
                            hadRows = True
                        End If
                    Loop While rd.NextResult()
                    affected = rd.RecordsAffected
                End Using
                o.Done(If(hadRows AndAlso affected <= 0, 0, &H10), Math.Max(affected, 0))
                Return o.ToArray()
            End Using
        Catch ex As Exception
            Dim msg = ex.Message.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Last().Trim()
            Dim m = Regex.Match(msg, "no such (table|column): (?:\w+\.)?(\S+)")
            If m.Success AndAlso m.Groups(1).Value = "table" Then Return ErrorReply(208, "Invalid object name '" & m.Groups(2).Value & "'.")
            If m.Success Then Return ErrorReply(207, "Invalid column name '" & m.Groups(2).Value & "'.")
            ' Apart from missing tables and columns, every failure is number 50000 with SQLite's
            ' last message line, not the number SQL Server would give.
            Return ErrorReply(50000, msg)
        End Try
    End Function

    Private Shared Function ToSqlite(v As Object) As Object
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.FFF", CultureInfo.InvariantCulture).TrimEnd("."c)
        Return v
    End Function

    Private Shared Function ReadValue(rd As SqliteDataReader, i As Integer) As Object
        Try
            Return rd.GetValue(i)
        Catch ex As Exception
            Return rd.GetString(i)
        End Try
    End Function

    ''' <summary>The TDS type of a column: from its declared type, else from its values; values a
    ''' declared type cannot hold (SQLite keeps any value in any column) make the column text.</summary>
    Private Shared Function KindOf(decl As String, rows As List(Of Object()), i As Integer, ByRef scale As Integer) As Integer
        decl = If(decl, "").ToUpperInvariant()
        Dim sm = Regex.Match(decl, ",\s*(\d+)\s*\)")
        scale = If(sm.Success, Math.Min(CInt(sm.Groups(1).Value), 28), If(decl.Contains("MONEY"), 4, 2))
        Dim k As Integer
        If decl.Contains("BIGINT") Then
            k = KBig
        ElseIf decl.Contains("INT") Then
            k = KInt
        ElseIf decl.StartsWith("BIT") OrElse decl.StartsWith("BOOL") Then
            k = KBit
        ElseIf decl.Contains("DATE") OrElse decl.Contains("TIME") Then
            k = KDate
        ElseIf Regex.IsMatch(decl, "DEC|NUM|MONEY") Then
            k = KDec
        ElseIf Regex.IsMatch(decl, "REAL|FLOA|DOUB") Then
            k = KFloat
        ElseIf Regex.IsMatch(decl, "CHAR|TEXT|CLOB") Then
            k = KText
        ElseIf Regex.IsMatch(decl, "BLOB|BINARY|IMAGE") Then
            k = KBin
        Else
            Dim v = rows.Select(Function(r) r(i)).FirstOrDefault(Function(x) x IsNot Nothing AndAlso x IsNot DBNull.Value)
            k = If(TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte, KInt,
                If(TypeOf v Is Double OrElse TypeOf v Is Single, KFloat, If(TypeOf v Is Decimal, KDec,
                If(TypeOf v Is DateTime, KDate, If(TypeOf v Is Boolean, KBit, If(TypeOf v Is Byte(), KBin, KText))))))
        End If
        For Each r In rows
            Dim v = r(i)
            If v Is Nothing OrElse v Is DBNull.Value Then Continue For
            Try
                Select Case k
                    Case KInt
                        Dim l = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                        If l > Integer.MaxValue OrElse l < Integer.MinValue Then k = KBig
                    Case KBig : Convert.ToInt64(v, CultureInfo.InvariantCulture)
                    Case KFloat : Convert.ToDouble(v, CultureInfo.InvariantCulture)
                    Case KDec : Convert.ToDecimal(v, CultureInfo.InvariantCulture)
                    Case KBit : Convert.ToBoolean(v, CultureInfo.InvariantCulture)
                    Case KDate : Convert.ToDateTime(v, CultureInfo.InvariantCulture)
                    Case KBin : If Not TypeOf v Is Byte() Then k = KText
                End Select
            Catch ex As Exception
                k = KText
            End Try
        Next
        Return k
    End Function

    ''' <summary>One result set: COLMETADATA, a ROW per record, DONE with the row count.</summary>
    Private Shared Sub WriteResult(o As TdsWriter, rd As SqliteDataReader)
        Dim n = rd.FieldCount
        Dim rows As New List(Of Object())
        While rd.Read()
            Dim row(n - 1) As Object
            For i = 0 To n - 1
                row(i) = ReadValue(rd, i)
            Next
            rows.Add(row)
        End While
        Dim kinds(n - 1) As Integer, scales(n - 1) As Integer, plp(n - 1) As Boolean
        o.U8(&H81)
        o.U16(n)
        For i = 0 To n - 1
            kinds(i) = KindOf(rd.GetDataTypeName(i), rows, i, scales(i))
            For Each r In rows
                If kinds(i) = KText AndAlso Not TypeOf r(i) Is DBNull AndAlso Text(r(i)).Length > 4000 Then plp(i) = True
                If kinds(i) = KBin AndAlso TypeOf r(i) Is Byte() AndAlso CType(r(i), Byte()).Length > 8000 Then plp(i) = True
            Next
            o.Write(0)
            ' Every column is flagged nullable, whatever its declaration; SQL Server reports each
            ' column's real nullability.
            o.U16(1)
            Select Case kinds(i)
                Case KInt : o.Write(New Byte() {&H26, 4})
                Case KBig : o.Write(New Byte() {&H26, 8})
                Case KFloat : o.Write(New Byte() {&H6D, 8})
                ' Decimals always report precision 38, not the declared precision SQL Server would
                ' send.
                Case KDec : o.Write(New Byte() {&H6A, 17, 38, CByte(scales(i))})
                Case KBit : o.Write(New Byte() {&H68, 1})
                Case KDate : o.Write(New Byte() {&H6F, 8})
                Case KText
                    ' Text columns are always sent as nvarchar(4000) or nvarchar(max) with one
                    ' fixed collation, even when the declared type is char or varchar; SQL Server
                    ' sends the declared type.
                    o.U8(&HE7)
                    o.U16(If(plp(i), &HFFFF, 8000))
                    o.Write(TdsWriter.Collation)
                Case KBin
                    o.U8(&HA5)
                    o.U16(If(plp(i), &HFFFF, 8000))
            End Select
            o.BVarChar(rd.GetName(i))
        Next
        For Each r In rows
            o.U8(&HD1)
            For i = 0 To n - 1
                Dim v = r(i)
                If v Is Nothing OrElse v Is DBNull.Value Then
                    If plp(i) Then
                        o.Write(-1L)
                    ElseIf kinds(i) = KText OrElse kinds(i) = KBin Then
                        o.U16(&HFFFF)
                    Else
                        o.U8(0)
                    End If
                    Continue For
                End If
                Select Case kinds(i)
                    Case KInt
                        o.U8(4)
                        o.Write(CInt(Convert.ToInt64(v, CultureInfo.InvariantCulture)))
                    Case KBig
                        o.U8(8)
                        o.Write(Convert.ToInt64(v, CultureInfo.InvariantCulture))
                    Case KFloat
                        o.U8(8)
                        o.Write(Convert.ToDouble(v, CultureInfo.InvariantCulture))
                    Case KDec
                        Dim d = Decimal.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture), scales(i))
                        Dim bits = Decimal.GetBits(Decimal.Truncate(Math.Abs(d) * CDec(10 ^ scales(i))))
                        o.U8(17)
                        o.U8(If(d < 0, 0, 1))
                        o.Write(bits(0))
                        o.Write(bits(1))
                        o.Write(bits(2))
                        o.Write(0)
                    Case KBit
                        o.U8(1)
                        o.U8(If(Convert.ToBoolean(v, CultureInfo.InvariantCulture), 1, 0))
                    Case KDate
                        Dim dt = Convert.ToDateTime(v, CultureInfo.InvariantCulture)
                        o.U8(8)
                        o.Write((dt.Date - New DateTime(1900, 1, 1)).Days)
                        o.Write(CInt(Math.Min(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3), 25919999)))
                    Case Else
                        Dim b = If(kinds(i) = KBin, CType(v, Byte()), Encoding.Unicode.GetBytes(Text(v)))
                        If plp(i) Then
                            o.Write(CLng(b.Length))
                            If b.Length > 0 Then o.Write(b.Length)
                            o.Write(b)
                            o.Write(0)
                        Else
                            o.U16(b.Length)
                            o.Write(b)
                        End If
                End Select
            Next
        Next
        o.Done(&H11, rows.Count)
    End Sub

    Private Shared Function Text(v As Object) As String
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        If TypeOf v Is Byte() Then Return BitConverter.ToString(CType(v, Byte())).Replace("-", "")
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function
End Class
