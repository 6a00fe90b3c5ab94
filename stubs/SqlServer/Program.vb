' Stand-in for Evraro's SQL Server, for this machine only (127.0.0.1). It is not SQL Server: it
' speaks as much TDS 7.4 as Mono's System.Data.SqlClient needs (prelogin without encryption, login,
' SQL batches, sp_executesql, transactions and the key-info schema query of SqlCommandBuilder) and
' hands each statement on to the local PostgreSQL through Npgsql, after Translate.vb has turned the
' T-SQL forms of AppAssist.exe's own SQL into PostgreSQL.
' Usage: dotnet run -- [port]; SQL_USER and SQL_PASSWORD give the one login it takes (default sa,
' secret), PG_CONN the PostgreSQL connection string (default the evraro database of evraro.sql).
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Npgsql

''' <summary>
''' Accepts loopback TDS connections, each on its own background thread, reads each client request
''' from its packets and answers prelogin and login itself. SQL batches and sp_executesql calls are
''' translated and run on one PostgreSQL connection per session, and their rows are written back as
''' TDS tokens. Only login opens that connection, so other requests assume login came first.
''' </summary>
Module Program
    Private ReadOnly SqlUser As String = If(Environment.GetEnvironmentVariable("SQL_USER"), "sa")
    Private ReadOnly SqlPassword As String = If(Environment.GetEnvironmentVariable("SQL_PASSWORD"), "secret")
    Private ReadOnly PgConn As String = If(Environment.GetEnvironmentVariable("PG_CONN"), "Host=127.0.0.1;Database=evraro;Username=evraro;Password=evraro")
    ' Latin1_General_CI_AS, sent with every text column and as the connection's collation.
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(args As String())
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 1433)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim session As New Session(client.GetStream())
            Try
                session.Run()
            Catch ex As EndOfStreamException
            Catch ex As IOException
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                session.Close()
            End Try
        End Using
    End Sub

    ''' <summary>One client connection and its PostgreSQL connection.</summary>
    Private Class Session
        Private ReadOnly Stream As Stream
        Private Pg As NpgsqlConnection
        Private Transaction As NpgsqlTransaction
        Private PacketSize As Integer = 4096
        Private Database As String = "EVRARO"

        Public Sub New(stream As Stream)
            Me.Stream = stream
        End Sub

        Public Sub Close()
            If Pg IsNot Nothing Then Pg.Dispose()
        End Sub

        Public Sub Run()
            Do
                Dim status As Byte = 0
                Dim type As Byte
                Dim body = ReadMessage(type, status)
                ' A connection taken again from the client's pool starts anew.
                If (status And &H8) <> 0 AndAlso Transaction IsNot Nothing Then
                    Transaction.Rollback()
                    Transaction = Nothing
                End If
                Select Case type
                    Case &H12 : Send(PreLogin())
                    Case &H10 : Send(Login(body))
                    Case &H1 : Send(Batch(Text(body, SkipHeaders(body), body.Length - SkipHeaders(body)), Nothing))
                    Case &H3 : Send(Rpc(body))
                    Case &HE : Send(TransactionRequest(body))
                    Case &H6
                        Dim w As New Tokens()
                        w.Done(&H20, 0)
                        Send(w.ToArray())
                    Case Else : Throw New InvalidDataException("TDS packet type " & type)
                End Select
            Loop
        End Sub

        Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
            Dim message As New MemoryStream()
            Dim header(7) As Byte
            Do
                ReadExactly(header)
                type = header(0)
                status = status Or header(1)
                Dim payload(header(2) * 256 + header(3) - 9) As Byte
                ReadExactly(payload)
                message.Write(payload, 0, payload.Length)
                If (header(1) And 1) <> 0 Then Return message.ToArray()
            Loop
        End Function

        Private Sub ReadExactly(buffer As Byte())
            Dim read = 0
            Do While read < buffer.Length
                Dim n = Stream.Read(buffer, read, buffer.Length - read)
                If n = 0 Then Throw New EndOfStreamException()
                read += n
            Loop
        End Sub

        ''' <summary>Sends one reply (packet type 4) in packets of the agreed size.</summary>
        Private Sub Send(reply As Byte())
            Dim offset = 0
            Dim id As Byte = 1
            Do
                Dim size = Math.Min(PacketSize - 8, reply.Length - offset)
                Dim last = offset + size >= reply.Length
                Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((size + 8) >> 8), CByte((size + 8) And &HFF), 0, 0, id, 0}
                Stream.Write(header, 0, 8)
                Stream.Write(reply, offset, size)
                offset += size
                id = CByte((id + 1) Mod 256)
                If last Then Exit Do
            Loop
            Stream.Flush()
        End Sub

        Private Function PreLogin() As Byte()
            ' Options: version, encryption (2: not supported), instance, thread id, MARS; then data.
            Dim data As New MemoryStream()
            Dim options = {(0, New Byte() {16, 0, 0, 0, 0, 0}), (1, New Byte() {2}), (2, New Byte() {0}), (3, New Byte() {}), (4, New Byte() {0})}
            Dim offset = options.Length * 5 + 1
            Dim head As New MemoryStream()
            For Each o In options
                head.WriteByte(CByte(o.Item1))
                head.WriteByte(CByte(offset >> 8)) : head.WriteByte(CByte(offset And &HFF))
                head.WriteByte(0) : head.WriteByte(CByte(o.Item2.Length))
                data.Write(o.Item2, 0, o.Item2.Length)
                offset += o.Item2.Length
            Next
            head.WriteByte(&HFF)
            data.WriteTo(head)
            Return head.ToArray()
        End Function

        Private Function Login(body As Byte()) As Byte()
            Dim field = Function(at As Integer) Text(body, BitConverter.ToUInt16(body, at), BitConverter.ToUInt16(body, at + 2) * 2)
            PacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(body, 8)))
            Dim userName = field(40)
            Dim passBytes = body.Skip(BitConverter.ToUInt16(body, 44)).Take(BitConverter.ToUInt16(body, 46) * 2).
                Select(Function(b) CByte((((b Xor &HA5) And &HF) << 4) Or ((b Xor &HA5) >> 4))).ToArray()
            Dim password = Encoding.Unicode.GetString(passBytes)
            Dim db = field(68)
            ' SQL Server rejects a database that does not exist or that the login may not use;
            ' here any name is accepted and echoed back, while the data always comes from the
            ' PG_CONN database.
            If db <> "" Then Database = db
            Dim w As New Tokens()
            If userName <> SqlUser OrElse password <> SqlPassword Then
                w.Error(18456, 14, "Login failed for user '" & userName & "'.")
                w.Done(2, 0)
                Return w.ToArray()
            End If
            Pg = New NpgsqlConnection(PgConn)
            Pg.Open()
            w.EnvChange(1, Database, "master")
            w.EnvChangeBytes(7, Collation, New Byte() {})
            w.EnvChange(4, PacketSize.ToString(), "4096")
            w.LoginAck()
            w.Done(0, 0)
            Return w.ToArray()
        End Function

        Private Function TransactionRequest(body As Byte()) As Byte()
            Dim request = BitConverter.ToUInt16(body, SkipHeaders(body))
            Dim w As New Tokens()
            ' Every transaction gets the same descriptor, whereas SQL Server hands out a distinct
            ' one for each transaction.
            Dim descriptor = BitConverter.GetBytes(1L)
            Select Case request
                Case 5
                    Transaction = Pg.BeginTransaction()
                    w.EnvChangeBytes(8, descriptor, New Byte() {})
                ' A commit or rollback with no open transaction is answered as if it succeeded,
                ' whereas SQL Server returns an error. Request codes other than begin, commit and
                ' rollback, such as savepoints, get only a DONE token and do nothing.
                Case 7, 8
                    If Transaction IsNot Nothing Then
                        If request = 7 Then Transaction.Commit() Else Transaction.Rollback()
                        Transaction = Nothing
                    End If
                    w.EnvChangeBytes(If(request = 7, 9, 10), New Byte() {}, descriptor)
            End Select
            w.Done(0, 0)
            Return w.ToArray()
        End Function

        ''' <summary>sp_executesql: the statement, its declarations, then the named values.</summary>
        Private Function Rpc(body As Byte()) As Byte()
            Dim r As New Reader(body, SkipHeaders(body))
            If r.Word() <> &HFFFF Then Throw New InvalidDataException("only sp_executesql is taken")
            ' The procedure id is read but not checked, so any procedure given by id runs as
            ' sp_executesql, unlike SQL Server, which runs the procedure that was asked for.
            r.Word() ' procedure id 10
            r.Word() ' option flags
            Dim sql As String = Nothing
            Dim values As New List(Of (String, Object))
            Dim index = 0
            Do While r.Position < body.Length
                Dim name = r.BVarChar()
                r.Byte() ' status
                Dim value = r.TypedValue()
                If index = 0 Then
                    sql = CStr(value)
                ElseIf index > 1 Then
                    values.Add((name.TrimStart("@"c), value))
                End If
                index += 1
            Loop
            ' SQL Server ends an RPC reply with return-status and DONEPROC tokens; this stub
            ' answers with the same DONE tokens as a plain batch.
            Return Batch(sql, values)
        End Function

        ''' <summary>Runs a batch on PostgreSQL and writes its results as TDS tokens.</summary>
        Private Function Batch(sql As String, values As List(Of (String, Object))) As Byte()
            Dim w As New Tokens()
            Dim schemaOnly = Regex.IsMatch(sql, "SET\s+FMTONLY\s+ON", RegexOptions.IgnoreCase)
            Dim keyInfo = Regex.IsMatch(sql, "SET\s+NO_BROWSETABLE\s+ON", RegexOptions.IgnoreCase)
            Dim statement = Translate.ToPostgres(sql)
            If statement = "" Then
                w.Done(0, 0)
                Return w.ToArray()
            End If
            Try
                Using command As New NpgsqlCommand(statement, Pg, Transaction)
                    If values IsNot Nothing Then
                        For Each v In values
                            command.Parameters.AddWithValue(v.Item1, If(v.Item2, DBNull.Value))
                        Next
                    End If
                    Using reader = command.ExecuteReader(If(schemaOnly, Data.CommandBehavior.SchemaOnly Or Data.CommandBehavior.KeyInfo, Data.CommandBehavior.Default))
                        Do
                            If reader.FieldCount > 0 Then
                                WriteResult(w, reader, sql, schemaOnly, keyInfo)
                            End If
                            If Not reader.NextResult() Then Exit Do
                            If reader.FieldCount = 0 Then w.Done(&H11, reader.RecordsAffected)
                        Loop
                        If reader.FieldCount = 0 Then w.Done(&H10, Math.Max(0, reader.RecordsAffected))
                    End Using
                End Using
            Catch ex As PostgresException
                ' Every PostgreSQL error goes out with severity 16, whereas SQL Server sends each
                ' error's own severity.
                w.Error(Translate.ErrorNumber(ex), 16, Translate.ErrorMessage(ex))
                w.Done(2, 0)
            End Try
            Return w.ToArray()
        End Function

        Private Sub WriteResult(w As Tokens, reader As NpgsqlDataReader, sql As String, schemaOnly As Boolean, keyInfo As Boolean)
            Dim rows As New List(Of Object())
            If Not schemaOnly Then
                Do While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                Loop
            End If
            Dim columns = Enumerable.Range(0, reader.FieldCount).Select(Function(i) New Column(Translate.ColumnName(reader.GetName(i), sql), reader.GetFieldType(i), rows, i)).ToList()
            w.ColMetadata(columns)
            If keyInfo Then
                Dim schema = reader.GetColumnSchema()
                Dim tables = schema.Select(Function(c) c.BaseTableName).Where(Function(t) t IsNot Nothing).Distinct().ToList()
                w.TabName(tables.Select(Function(t) t.ToUpperInvariant()).ToList())
                w.ColInfo(schema.Select(Function(c) (CByte(tables.IndexOf(c.BaseTableName) + 1), c.IsKey.GetValueOrDefault())).ToList())
            End If
            For Each row In rows
                w.Row(columns, row)
            Next
            w.Done(&H10 Or &H1, rows.Count)
        End Sub

        ''' <summary>Where the text after ALL_HEADERS starts (TDS 7.2 and later).</summary>
        Private Shared Function SkipHeaders(body As Byte()) As Integer
            Return BitConverter.ToInt32(body, 0)
        End Function
    End Class

    Friend Function Text(bytes As Byte(), offset As Integer, length As Integer) As String
        Return Encoding.Unicode.GetString(bytes, offset, length)
    End Function

    ''' <summary>A result column: its name and the TDS type its .NET type is sent as.</summary>
    Friend Class Column
        Public Name As String
        Public Type As Type
        Public Scale As Byte

        Public Sub New(name As String, type As Type, rows As List(Of Object()), index As Integer)
            Me.Name = name
            ' A date column goes as datetime, as SQL Server's date columns reach SqlClient as DateTime.
            Me.Type = If(type Is GetType(DateOnly), GetType(DateTime), type)
            ' Precision is always sent as 38. The scale is the largest scale among the fetched
            ' values, capped at 18, or 2 when there are no rows, whereas SQL Server sends the
            ' column's declared precision and scale. For example, values 1.5 and 2.25 give a scale
            ' of 2.
            If type Is GetType(Decimal) Then
                Scale = CByte(Math.Min(18, rows.Select(Function(r) If(TypeOf r(index) Is Decimal, CInt(CDec(r(index)).Scale), 0)).DefaultIfEmpty(2).Max()))
            End If
        End Sub
    End Class

    ''' <summary>Reads the RPC parameter stream.</summary>
    Friend Class Reader
        Private ReadOnly Bytes As Byte()
        Public Position As Integer

        Public Sub New(bytes As Byte(), position As Integer)
            Me.Bytes = bytes
            Me.Position = position
        End Sub

        Public Function [Byte]() As Byte
            Position += 1
            Return Bytes(Position - 1)
        End Function

        Public Function Word() As Integer
            Position += 2
            Return BitConverter.ToUInt16(Bytes, Position - 2)
        End Function

        Public Function Take(count As Integer) As Byte()
            Dim part = Bytes.Skip(Position).Take(count).ToArray()
            Position += count
            Return part
        End Function

        Public Function BVarChar() As String
            Dim length = [Byte]()
            Return Encoding.Unicode.GetString(Take(length * 2))
        End Function

        ''' <summary>TYPE_INFO followed by the value, for the types SqlClient sends.</summary>
        Public Function TypedValue() As Object
            Dim type = [Byte]()
            Select Case type
                Case &H26, &H68, &H6D, &H6F, &H6E, &H24 ' INTN, BITN, FLTN, DATETIMN, MONEYN, GUID
                    [Byte]()
                    Dim length = [Byte]()
                    If length = 0 Then Return Nothing
                    Dim v = Take(length)
                    Select Case type
                        Case &H26 : Return If(length = 1, CLng(v(0)), If(length = 2, CLng(BitConverter.ToInt16(v, 0)), If(length = 4, CLng(BitConverter.ToInt32(v, 0)), BitConverter.ToInt64(v, 0))))
                        Case &H68 : Return v(0) <> 0
                        Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
                        Case &H6F
                            If length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                            Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(BitConverter.ToUInt32(v, 4) * 10.0 / 3)
                        Case &H6E : Return If(length = 4, BitConverter.ToInt32(v, 0) / 10000D, ((CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4)) / 10000D)
                        Case Else : Return New Guid(v)
                    End Select
                Case &H6A, &H6C ' DECIMALN, NUMERICN
                    [Byte]()
                    [Byte]()
                    Dim scale = [Byte]()
                    Dim length = [Byte]()
                    If length = 0 Then Return Nothing
                    Dim sign = [Byte]()
                    Dim magnitude = Take(length - 1).Concat(New Byte(16) {}).Take(12).ToArray()
                    Return New Decimal(BitConverter.ToInt32(magnitude, 0), BitConverter.ToInt32(magnitude, 4), BitConverter.ToInt32(magnitude, 8), sign = 0, scale)
                Case &H28 ' DATEN
                    Dim length = [Byte]()
                    If length = 0 Then Return Nothing
                    Dim d = Take(3)
                    Return New DateTime(1, 1, 1).AddDays(d(0) Or (d(1) << 8) Or (d(2) << 16))
                Case &H2A ' DATETIME2N
                    Dim scale = [Byte]()
                    Dim length = [Byte]()
                    If length = 0 Then Return Nothing
                    Dim v = Take(length)
                    Dim time = v.Take(length - 3).Concat(New Byte(7) {}).Take(8).ToArray()
                    Dim days = v(length - 3) Or (v(length - 2) << 8) Or (v(length - 1) << 16)
                    Return New DateTime(1, 1, 1).AddDays(days).AddTicks(BitConverter.ToInt64(time, 0) * CLng(Math.Pow(10, 7 - scale)))
                Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' NVARCHAR, VARCHAR, NCHAR, CHAR, VARBINARY, BINARY
                    Dim maxLength = Word()
                    If type <> &HA5 AndAlso type <> &HAD Then Take(5)
                    Dim data As Byte()
                    If maxLength = &HFFFF Then
                        Dim total = BitConverter.ToUInt64(Take(8), 0)
                        If total = ULong.MaxValue Then Return Nothing
                        Dim all As New MemoryStream()
                        Do
                            Dim chunk = BitConverter.ToInt32(Take(4), 0)
                            If chunk = 0 Then Exit Do
                            all.Write(Take(chunk), 0, chunk)
                        Loop
                        data = all.ToArray()
                    Else
                        Dim length = Word()
                        If length = &HFFFF Then Return Nothing
                        data = Take(length)
                    End If
                    If type = &HE7 OrElse type = &HEF Then Return Encoding.Unicode.GetString(data)
                    If type = &HA7 OrElse type = &HAF Then Return Encoding.Latin1.GetString(data)
                    Return data
                Case Else
                    Throw New InvalidDataException("parameter type " & type)
            End Select
        End Function
    End Class

    ''' <summary>Writes the tokens of one reply.</summary>
    Friend Class Tokens
        Private ReadOnly Buffer As New MemoryStream()
        Private ReadOnly W As New BinaryWriter(Buffer)

        Public Function ToArray() As Byte()
            Return Buffer.ToArray()
        End Function

        Private Sub BVarChar(value As String)
            W.Write(CByte(value.Length))
            W.Write(Encoding.Unicode.GetBytes(value))
        End Sub

        Private Sub WithLength(token As Byte, body As Action(Of BinaryWriter))
            Dim part As New MemoryStream()
            body(New BinaryWriter(part))
            W.Write(token)
            W.Write(CUShort(part.Length))
            W.Write(part.ToArray())
        End Sub

        Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
            WithLength(&HE3, Sub(b)
                                 b.Write(type)
                                 b.Write(CByte(newValue.Length)) : b.Write(Encoding.Unicode.GetBytes(newValue))
                                 b.Write(CByte(oldValue.Length)) : b.Write(Encoding.Unicode.GetBytes(oldValue))
                             End Sub)
        End Sub

        Public Sub EnvChangeBytes(type As Byte, newValue As Byte(), oldValue As Byte())
            WithLength(&HE3, Sub(b)
                                 b.Write(type)
                                 b.Write(CByte(newValue.Length)) : b.Write(newValue)
                                 b.Write(CByte(oldValue.Length)) : b.Write(oldValue)
                             End Sub)
        End Sub

        Public Sub LoginAck()
            WithLength(&HAD, Sub(b)
                                 b.Write(CByte(1))
                                 b.Write(New Byte() {&H74, 0, 0, 4})
                                 Dim name = "Microsoft SQL Server"
                                 b.Write(CByte(name.Length)) : b.Write(Encoding.Unicode.GetBytes(name))
                                 b.Write(New Byte() {16, 0, 0, 0})
                             End Sub)
        End Sub

        Public Sub [Error](number As Integer, severity As Byte, message As String)
            WithLength(&HAA, Sub(b)
                                 b.Write(number)
                                 b.Write(CByte(1))
                                 b.Write(severity)
                                 b.Write(CUShort(message.Length)) : b.Write(Encoding.Unicode.GetBytes(message))
                                 b.Write(CByte(0))
                                 b.Write(CByte(0))
                                 ' Server and procedure names go out empty and the line number is
                                 ' always 1, whereas SQL Server reports its own name and the
                                 ' failing line.
                                 b.Write(1)
                             End Sub)
        End Sub

        Public Sub Done(status As Integer, count As Long)
            W.Write(CByte(&HFD))
            W.Write(CUShort(status))
            ' The current-command field holds the same code for every statement, whereas SQL
            ' Server reports the kind of statement that ran.
            W.Write(CUShort(&HC1))
            W.Write(count)
        End Sub

        Public Sub ColMetadata(columns As List(Of Column))
            W.Write(CByte(&H81))
            W.Write(CUShort(columns.Count))
            For Each c In columns
                ' Every column is declared nullable with user type 0, whereas SQL Server sends
                ' each column's own nullability, identity flag and user type.
                W.Write(0)
                W.Write(CUShort(&H9)) ' nullable, updatable (read/write unknown)
                Select Case c.Type
                    Case GetType(Short), GetType(Integer) : W.Write(New Byte() {&H26, 4})
                    Case GetType(Long) : W.Write(New Byte() {&H26, 8})
                    Case GetType(Boolean) : W.Write(New Byte() {&H68, 1})
                    Case GetType(Single), GetType(Double) : W.Write(New Byte() {&H6D, 8})
                    Case GetType(Decimal) : W.Write(New Byte() {&H6A, 17, 38, c.Scale})
                    Case GetType(DateTime) : W.Write(New Byte() {&H6F, 8})
                    Case Else
                        ' Every type not listed, text included, is declared as nvarchar(max),
                        ' whereas SQL Server sends the column's declared type and length.
                        W.Write(CByte(&HE7)) : W.Write(CUShort(&HFFFF)) : W.Write(Collation)
                End Select
                BVarChar(c.Name)
            Next
        End Sub

        Public Sub TabName(tables As List(Of String))
            WithLength(&HA4, Sub(b)
                                 For Each t In tables
                                     b.Write(CByte(1))
                                     b.Write(CUShort(t.Length)) : b.Write(Encoding.Unicode.GetBytes(t))
                                 Next
                             End Sub)
        End Sub

        Public Sub ColInfo(columns As List(Of (Byte, Boolean)))
            WithLength(&HA5, Sub(b)
                                 For i = 0 To columns.Count - 1
                                     b.Write(CByte(i + 1))
                                     b.Write(columns(i).Item1)
                                     b.Write(CByte(If(columns(i).Item2, &H8, 0)))
                                 Next
                             End Sub)
        End Sub

        Public Sub Row(columns As List(Of Column), values As Object())
            W.Write(CByte(&HD1))
            For i = 0 To columns.Count - 1
                Dim v = values(i)
                Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
                Select Case columns(i).Type
                    Case GetType(Short), GetType(Integer)
                        If isNull Then W.Write(CByte(0)) Else W.Write(CByte(4)) : W.Write(Convert.ToInt32(v))
                    Case GetType(Long)
                        If isNull Then W.Write(CByte(0)) Else W.Write(CByte(8)) : W.Write(Convert.ToInt64(v))
                    Case GetType(Boolean)
                        If isNull Then W.Write(CByte(0)) Else W.Write(CByte(1)) : W.Write(CByte(If(CBool(v), 1, 0)))
                    Case GetType(Single), GetType(Double)
                        If isNull Then W.Write(CByte(0)) Else W.Write(CByte(8)) : W.Write(Convert.ToDouble(v))
                    Case GetType(Decimal)
                        If isNull Then
                            W.Write(CByte(0))
                        Else
                            Dim d = Decimal.Round(CDec(v), columns(i).Scale)
                            Dim scaled = Math.Abs(d) * CDec(Math.Pow(10, columns(i).Scale))
                            Dim bits = Decimal.GetBits(Decimal.Truncate(scaled))
                            W.Write(CByte(17)) : W.Write(CByte(If(d < 0, 0, 1)))
                            W.Write(bits(0)) : W.Write(bits(1)) : W.Write(bits(2)) : W.Write(0)
                        End If
                    Case GetType(DateTime)
                        If isNull Then
                            W.Write(CByte(0))
                        Else
                            Dim t = If(TypeOf v Is DateOnly, CType(v, DateOnly).ToDateTime(TimeOnly.MinValue), CDate(v))
                            W.Write(CByte(8))
                            W.Write(CInt((t.Date - New DateTime(1900, 1, 1)).TotalDays))
                            W.Write(CUInt(Math.Round(t.TimeOfDay.TotalMilliseconds * 3 / 10)))
                        End If
                    Case Else
                        If isNull Then
                            W.Write(ULong.MaxValue)
                        Else
                            Dim data = Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                            W.Write(CULng(data.Length))
                            If data.Length > 0 Then W.Write(data.Length) : W.Write(data)
                            W.Write(0)
                        End If
                End Select
            Next
        End Sub
    End Class
End Module

