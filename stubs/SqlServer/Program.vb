' Stand-in for SQL Server: a small TDS server that runs each statement on SQLite
' (through Microsoft.Data.Sqlite) and sends the rows back typed by the columns' declared types.
' Usage: dotnet SqlServer.dll <port> <sqlite-db-file> [<schema.sql>]
' It speaks just enough TDS 7.4 for a SqlClient: PRELOGIN (no TLS), LOGIN7 (any login), SQL batches,
' sp_executesql RPCs with typed parameters, and transaction manager requests. Each client connection
' gets a thread and its own SQLite connection. The only rewrite of a statement is dropping "[dbo]."/"dbo.".
' DATETIME values are stored as text 'yyyy-MM-dd HH:mm:ss'; DECIMAL/MONEY/FLOAT/REAL columns come back as float.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Microsoft.Data.Sqlite
Imports SQLitePCL

Module Program
    Friend ConnStr As String
    Friend TranCounter As Long
    Friend ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Friend ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Friend ReadOnly Epoch1900 As New DateTime(1900, 1, 1)

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer <port> <sqlite-db-file> [<schema.sql>]")
            Return 2
        End If
        Dim port = Integer.Parse(args(0), Inv)
        Dim isNew = Not File.Exists(args(1))
        ConnStr = New SqliteConnectionStringBuilder With {.DataSource = args(1), .Pooling = False, .DefaultTimeout = 15}.ToString()
        Try
            Using c As New SqliteConnection(ConnStr)
                c.Open()
                Run(c, "PRAGMA journal_mode=WAL")
                If isNew AndAlso args.Length > 2 Then
                    Using t = c.BeginTransaction()
                        Run(c, File.ReadAllText(args(2)), t)
                        t.Commit()
                    End Using
                End If
            End Using
        Catch When isNew
            For Each f In {"", "-wal", "-shm"} : File.Delete(args(1) & f) : Next
            Throw
        End Try
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim th As New Thread(Sub() Call New Session(client).Serve()) With {.IsBackground = True}
            th.Start()
        Loop
    End Function

    Sub Run(c As SqliteConnection, sql As String, Optional t As SqliteTransaction = Nothing)
        Using cmd = c.CreateCommand()
            cmd.CommandText = sql
            cmd.Transaction = t
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Extension> Sub BVar(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    <Extension> Sub USVar(w As BinaryWriter, s As String)
        w.Write(CUShort(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    <Extension> Function BVarRead(r As BinaryReader) As String
        Return Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
    End Function

    ''' <summary>
    ''' Fractions of a second are dropped, so datetime parameters keep whole seconds only, where SQL
    ''' Server's datetime keeps about 1/300 of a second.
    ''' </summary>
    Function DateText(d As DateTime) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
    End Function
End Module

Class Session
    ReadOnly client As TcpClient
    ReadOnly net As NetworkStream
    ReadOnly outBuf As New MemoryStream()
    ReadOnly w As BinaryWriter
    ReadOnly db As New SqliteConnection(ConnStr)
    Dim packetSize As Integer = 4096
    Dim packetId As Byte = 1
    Dim tranId As Long

    Sub New(c As TcpClient)
        client = c
        net = c.GetStream()
        w = New BinaryWriter(outBuf)
    End Sub

    Sub Serve()
        Try
            db.Open()
            Program.Run(db, "PRAGMA busy_timeout=5000")
            Do
                Dim status As Byte
                Dim type As Integer = -1
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                If (status And &H8) <> 0 AndAlso raw.sqlite3_get_autocommit(db.Handle) = 0 Then Program.Run(db, "ROLLBACK")
                Dim r As New BinaryReader(New MemoryStream(msg), Encoding.Unicode)
                Try
                    Select Case type
                        Case 18 : PreLogin()
                        Case 16 : Login(msg)
                        Case 1
                            SkipHeaders(r)
                            Exec(Encoding.Unicode.GetString(msg, CInt(r.BaseStream.Position), msg.Length - CInt(r.BaseStream.Position)), Nothing, False)
                        Case 3 : Rpc(r)
                        Case 14 : Tran(r)
                        Case 6 : Done(&HFD, &H20, 0, 0)
                        Case Else : Throw New InvalidDataException("unsupported TDS packet type " & type)
                    End Select
                Catch ex As Exception When TypeOf ex Is EndOfStreamException OrElse Not (TypeOf ex Is IOException OrElse TypeOf ex Is SocketException)
                    outBuf.SetLength(0)
                    ErrorToken(ex.Message)
                    Done(&HFD, 2, 0, 0)
                End Try
                Send(True)
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            db.Dispose()
            client.Close()
        End Try
    End Sub

    Function ReadMessage(ByRef type As Integer, ByRef status As Byte) As Byte()
        Dim msg As New MemoryStream()
        Dim head(7) As Byte
        status = 0
        Do
            If Not ReadFull(head) Then Return Nothing
            type = head(0)
            status = status Or head(1)
            Dim body((head(2) * 256 + head(3)) - 9) As Byte
            If Not ReadFull(body) Then Return Nothing
            msg.Write(body)
        Loop Until (head(1) And 1) <> 0
        Return msg.ToArray()
    End Function

    Function ReadFull(buf As Byte()) As Boolean
        Dim n = 0
        While n < buf.Length
            Dim k = net.Read(buf, n, buf.Length - n)
            If k = 0 Then Return False
            n += k
        End While
        Return True
    End Function

    ' Sends whole packets from the output buffer; with last=True also the rest, marked end of message.
    Sub Send(last As Boolean)
        Dim data = outBuf.ToArray()
        Dim p = 0, max = packetSize - 8
        While data.Length - p > max OrElse (last AndAlso p < data.Length)
            Dim n = Math.Min(max, data.Length - p)
            Dim eom = last AndAlso p + n = data.Length
            Dim packet(n + 7) As Byte
            packet(0) = 4 : packet(1) = If(eom, 1, 0) : packet(2) = CByte((n + 8) >> 8) : packet(3) = CByte((n + 8) And 255) : packet(6) = packetId
            Array.Copy(data, p, packet, 8, n)
            net.Write(packet, 0, packet.Length)
            packetId = CByte((packetId + 1) And 255)
            p += n
        End While
        outBuf.SetLength(0)
        outBuf.Write(data, p, data.Length - p)
    End Sub

    Sub Token(type As Byte, body As Action(Of BinaryWriter))
        Dim ms As New MemoryStream()
        body(New BinaryWriter(ms, Encoding.Unicode))
        w.Write(type)
        w.Write(CUShort(ms.Length))
        w.Write(ms.ToArray())
    End Sub

    Sub EnvChange(kind As Byte, newValue As Byte(), oldValue As Byte())
        Token(&HE3, Sub(x)
                        x.Write(kind)
                        x.Write(CByte(newValue.Length)) : x.Write(newValue)
                        x.Write(CByte(oldValue.Length)) : x.Write(oldValue)
                    End Sub)
    End Sub

    Sub EnvChange(kind As Byte, newValue As String)
        Token(&HE3, Sub(x)
                        x.Write(kind)
                        x.BVar(newValue)
                        x.Write(CByte(0))
                    End Sub)
    End Sub

    Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        w.Write(token)
        w.Write(CUShort(status))
        w.Write(CUShort(curCmd))
        w.Write(count)
    End Sub

    Sub PreLogin()
        Dim opts As Byte()() = {New Byte() {13, 0, 6, 64, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            w.Write(CByte(i))
            w.Write(CByte(offset >> 8)) : w.Write(CByte(offset And 255))
            w.Write(CByte(0)) : w.Write(CByte(opts(i).Length))
            offset += opts(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each o In opts : w.Write(o) : Next
    End Sub

    Sub Login(msg As Byte())
        Dim requested = BitConverter.ToInt32(msg, 8)
        If requested >= 512 AndAlso requested <= 32767 Then packetSize = requested
        Dim dbName = Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, 68), BitConverter.ToUInt16(msg, 70) * 2)
        If dbName = "" Then dbName = "master"
        EnvChange(1, dbName)
        EnvChange(7, Collation, Array.Empty(Of Byte)())
        EnvChange(4, packetSize.ToString(Inv))
        Token(&HAD, Sub(x)
                        x.Write(CByte(1))
                        x.Write(New Byte() {&H74, 0, 0, 4})
                        x.BVar("SQLite stand-in")
                        x.Write(New Byte() {13, 0, 6, 64})
                    End Sub)
        Done(&HFD, 0, 0, 0)
    End Sub

    Shared Sub SkipHeaders(r As BinaryReader)
        r.BaseStream.Position = r.ReadUInt32()
    End Sub

    Sub Tran(r As BinaryReader)
        SkipHeaders(r)
        Dim kind = r.ReadUInt16()
        Try
            Select Case kind
                Case 5
                    ' BEGIN IMMEDIATE takes SQLite's write lock at once. While one connection
                    ' holds a transaction, another connection's begin or write waits up to the
                    ' 5-second busy_timeout and then fails. This is unlike SQL Server, where a
                    ' transaction locks only what it touches.
                    Program.Run(db, "BEGIN IMMEDIATE")
                    tranId = Interlocked.Increment(TranCounter)
                    EnvChange(8, BitConverter.GetBytes(tranId), Array.Empty(Of Byte)())
                Case 7, 8
                    Program.Run(db, If(kind = 7, "COMMIT", "ROLLBACK"))
                    EnvChange(CByte(If(kind = 7, 9, 10)), Array.Empty(Of Byte)(), BitConverter.GetBytes(tranId))
                Case Else
                    ' Other transaction manager requests, such as save points, get an error here,
                    ' whereas SQL Server supports them.
                    Throw New NotSupportedException("transaction request " & kind & " is not supported")
            End Select
            Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            ErrorToken(ex.Message)
            Done(&HFD, 2, 0, 0)
        End Try
    End Sub

    Sub Rpc(r As BinaryReader)
        SkipHeaders(r)
        Dim nameLen = r.ReadUInt16()
        Dim proc = If(nameLen = &HFFFF, CStr(r.ReadUInt16()), Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2)))
        r.ReadUInt16()
        ' Only sp_executesql, by name or by procedure ID 10, is run; any other stored procedure
        ' gets an error, whereas SQL Server executes it.
        If proc <> "10" AndAlso Not proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ErrorToken("stored procedure '" & proc & "' is not supported")
            Done(&HFE, 2, 0, 0)
            Return
        End If
        Dim args As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name = r.BVarRead()
            r.ReadByte()
            args.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        ' The declaration list in the second argument is ignored, so values bind by name without
        ' being converted to their declared types as SQL Server does.
        Exec(CStr(args(0).Value), args.Skip(2), True)
    End Sub

    Shared Function ReadValue(r As BinaryReader) As Object
        Dim type = r.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(n)
                Select Case type
                    Case &H26 : Return If(n = 1, CLng(b(0)), If(n = 2, CLng(BitConverter.ToInt16(b, 0)), If(n = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
                    Case &H68 : Return If(b(0) <> 0, 1L, 0L)
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    ' Money here, and decimal below, become Double, so digits beyond about 15
                    ' significant places are lost, unlike SQL Server's exact values.
                    Case &H6E : Return If(n = 4, BitConverter.ToInt32(b, 0), (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000.0
                    Case &H6F
                        If n = 4 Then Return DateText(Epoch1900.AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2)))
                        Return DateText(Epoch1900.AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0)))
                    Case Else : Return New Guid(b).ToString()
                End Select
            Case &H6A, &H6C
                r.ReadBytes(2)
                Dim scale = r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim positive = r.ReadByte() = 1
                Dim m(15) As Byte
                Array.Copy(r.ReadBytes(n - 1), m, n - 1)
                Return CDbl(New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), Not positive, scale))
            Case &H28, &H29, &H2A, &H2B
                Dim scale = If(type = &H28, 0, r.ReadByte())
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(n)
                Dim tl = If(type = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                Dim t = 0L
                For i = tl - 1 To 0 Step -1 : t = t * 256 + b(i) : Next
                Dim time = TimeSpan.FromTicks(t * CLng(Math.Pow(10, 7 - scale)))
                If type = &H29 Then Return time.ToString("hh\:mm\:ss", Inv)
                Dim d = DateTime.MinValue.AddDays(b(tl) + b(tl + 1) * 256 + b(tl + 2) * 65536).Add(time)
                If type = &H2B Then d = d.AddMinutes(BitConverter.ToInt16(b, tl + 3))
                Return DateText(d)
            Case &H23, &H63, &H22
                r.ReadInt32()
                If type <> &H22 Then r.ReadBytes(5)
                Dim n = r.ReadInt32()
                If n < 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(n)
                Return If(type = &H63, Encoding.Unicode.GetString(b), If(type = &H23, Encoding.Latin1.GetString(b), CObj(b)))
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim max = r.ReadUInt16()
                If type <> &HA5 AndAlso type <> &HAD Then r.ReadBytes(5)
                Dim b As Byte()
                If max = &HFFFF Then
                    If r.ReadUInt64() = UInt64.MaxValue Then Return DBNull.Value
                    Dim ms As New MemoryStream()
                    Do
                        Dim chunk = r.ReadUInt32()
                        If chunk = 0 Then Exit Do
                        ms.Write(r.ReadBytes(CInt(chunk)))
                    Loop
                    b = ms.ToArray()
                Else
                    Dim n = r.ReadUInt16()
                    If n = &HFFFF Then Return DBNull.Value
                    b = r.ReadBytes(n)
                End If
                If type = &HE7 OrElse type = &HEF Then Return Encoding.Unicode.GetString(b)
                If type = &HA7 OrElse type = &HAF Then Return Encoding.Latin1.GetString(b)
                Return b
        End Select
        Throw New NotSupportedException("parameter type 0x" & type.ToString("X2") & " is not supported")
    End Function

    Sub ErrorToken(message As String)
        Token(&HAA, Sub(x)
                        x.Write(50000)
                        x.Write(CByte(1))
                        x.Write(CByte(16))
                        x.USVar(message)
                        x.BVar("SqlServerStandIn")
                        x.BVar("")
                        x.Write(1)
                    End Sub)
    End Sub

    Shared ReadOnly DboPrefix As New Regex("\[dbo\]\.|\bdbo\.", RegexOptions.IgnoreCase)

    Sub Exec(sql As String, args As IEnumerable(Of KeyValuePair(Of String, Object)), rpc As Boolean)
        Dim doneTok As Byte = If(rpc, &HFF, &HFD)
        Try
            Using cmd = db.CreateCommand()
                ' The statement runs in SQLite's dialect, so T-SQL-only syntax such as TOP or
                ' GETDATE() fails here although SQL Server accepts it.
                cmd.CommandText = DboPrefix.Replace(sql, "")
                If args IsNot Nothing Then
                    For Each a In args
                        cmd.Parameters.AddWithValue(If(a.Key.StartsWith("@"), a.Key, "@" & a.Key), a.Value)
                    Next
                End If
                Dim before = raw.sqlite3_total_changes(db.Handle)
                Using rd = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then
                            Dim n = WriteResult(rd)
                            Done(doneTok, &H11, &HC1, n)
                        End If
                    Loop While rd.NextResult()
                    Dim affected = If(rd.RecordsAffected < 0, -1, raw.sqlite3_total_changes(db.Handle) - before)
                    Done(doneTok, If(affected >= 0, &H10, 0) Or If(rpc, 1, 0), 0, Math.Max(affected, 0))
                End Using
            End Using
        Catch ex As Exception When Not (TypeOf ex Is IOException OrElse TypeOf ex Is SocketException)
            ErrorToken(ex.Message)
            Done(doneTok, 2 Or If(rpc, 1, 0), 0, 0)
        End Try
        If rpc Then
            w.Write(CByte(&H79))
            w.Write(0)
            Done(&HFE, 0, 0, 0)
        End If
    End Sub

    ' Column kinds: I = INTN 4, L = INTN 8, B = BITN, D = DATETIMN 8, F = FLTN 8, S = NVARCHAR.
    Shared Function Kind(rd As SqliteDataReader, i As Integer) As Char
        Dim decl = raw.sqlite3_column_decltype(rd.Handle, i).utf8_to_string()
        If decl Is Nothing Then
            Select Case rd.GetDataTypeName(i)
                Case "INTEGER" : Return "L"c
                Case "REAL" : Return "F"c
                Case Else : Return "S"c
            End Select
        End If
        decl = decl.Split("("c)(0).Trim().ToUpperInvariant()
        Select Case decl
            Case "INT", "INTEGER", "SMALLINT", "TINYINT" : Return "I"c
            Case "BIGINT" : Return "L"c
            Case "BIT", "BOOLEAN" : Return "B"c
            Case "DATETIME", "DATE", "SMALLDATETIME", "DATETIME2" : Return "D"c
            Case "DECIMAL", "NUMERIC", "MONEY", "SMALLMONEY", "FLOAT", "REAL", "DOUBLE" : Return "F"c
            ' Any other declared type, including VARCHAR, CHAR and BLOB, comes back as NVARCHAR,
            ' and BLOB bytes are decoded as UTF-8 text instead of being sent as binary as SQL
            ' Server would.
            Case Else : Return "S"c
        End Select
    End Function

    Function WriteResult(rd As SqliteDataReader) As Long
        Dim kinds(rd.FieldCount - 1) As Char
        w.Write(CByte(&H81))
        w.Write(CUShort(rd.FieldCount))
        For i = 0 To rd.FieldCount - 1
            kinds(i) = Kind(rd, i)
            w.Write(0)
            w.Write(CUShort(1))
            Select Case kinds(i)
                Case "I"c : w.Write(New Byte() {&H26, 4})
                Case "L"c : w.Write(New Byte() {&H26, 8})
                Case "B"c : w.Write(New Byte() {&H68, 1})
                Case "D"c : w.Write(New Byte() {&H6F, 8})
                Case "F"c : w.Write(New Byte() {&H6D, 8})
                Case Else
                    w.Write(CByte(&HE7)) : w.Write(CUShort(8000)) : w.Write(Collation)
            End Select
            Dim name = rd.GetName(i)
            w.BVar(If(name.Length > 128, name.Substring(0, 128), name))
        Next
        Dim rows = 0L
        While rd.Read()
            Dim rowStart = outBuf.Length
            Try
                w.Write(CByte(&HD1))
                For i = 0 To kinds.Length - 1
                    WriteValue(kinds(i), If(rd.IsDBNull(i), Nothing, rd.GetValue(i)))
                Next
            Catch
                outBuf.SetLength(rowStart)
                Throw
            End Try
            rows += 1
            If outBuf.Length >= packetSize Then Send(False)
        End While
        Return rows
    End Function

    Sub WriteValue(kind As Char, v As Object)
        If v Is Nothing Then
            If kind = "S"c Then w.Write(CUShort(&HFFFF)) Else w.Write(CByte(0))
            Return
        End If
        Select Case kind
            Case "I"c : w.Write(CByte(4)) : w.Write(Convert.ToInt32(v, Inv))
            Case "L"c : w.Write(CByte(8)) : w.Write(Convert.ToInt64(v, Inv))
            Case "B"c : w.Write(CByte(1)) : w.Write(CByte(If(CBool(v), 1, 0)))
            Case "F"c : w.Write(CByte(8)) : w.Write(Convert.ToDouble(v, Inv))
            Case "D"c
                Dim d = DateTime.Parse(Convert.ToString(v, Inv), Inv)
                Dim days = (d.Date - Epoch1900).Days
                Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                w.Write(CByte(8)) : w.Write(days) : w.Write(CUInt(ticks))
            Case Else
                Dim s = If(TypeOf v Is Byte(), Encoding.UTF8.GetString(DirectCast(v, Byte())), Convert.ToString(v, Inv))
                w.Write(CUShort(s.Length * 2))
                w.Write(Encoding.Unicode.GetBytes(s))
        End Select
    End Sub
End Class
