' Stand-in for SQL Server: speaks TDS to SqlClient on 127.0.0.1 and hands each statement to PostgreSQL.
' One thread and one PostgreSQL session (Npgsql) per client connection.
Module Program
    Public PgConnString As String

    Function Main(args As String()) As Integer
        Dim port = 1433, schema As String = Nothing
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--postgres" ' no Npgsql pool: a client's PostgreSQL session ends with it
                    PgConnString = New NpgsqlConnectionStringBuilder(args(i + 1)) With {.Pooling = False}.ToString()
                Case "--port" : port = CInt(args(i + 1))
                Case "--schema" : schema = args(i + 1)
            End Select
        Next
        If PgConnString Is Nothing Then
            Console.Error.WriteLine("usage: SqlServer --postgres ""<Npgsql connection string>"" [--port 1433] [--schema file.sql]")
            Return 2
        End If
        If schema IsNot Nothing Then
            Using pg As New NpgsqlConnection(PgConnString)
                pg.Open()
                For Each part In Regex.Split(File.ReadAllText(schema), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If part.Trim() = "" Then Continue For
                    Try
                        Using cmd As New NpgsqlCommand(Translate(part, "", ""), pg)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        Console.Error.WriteLine("schema: " & ex.Message)
                        Return 1
                    End Try
                Next
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim c As New Client(listener.AcceptTcpClient())
            Dim t As New Thread(AddressOf c.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function
End Module

Class Client
    Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    ReadOnly Tcp As TcpClient
    Dim S As NetworkStream
    Dim Pg As NpgsqlConnection
    Dim Host As String = "", User As String = ""

    Sub New(tcp As TcpClient)
        Me.Tcp = tcp
    End Sub

    Sub Run()
        Try
            S = Tcp.GetStream()
            Do
                Dim type As Integer
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : Login(msg)
                    Case &H1
                        Dim h = BitConverter.ToInt32(msg, 0)
                        Execute(Encoding.Unicode.GetString(msg, h, msg.Length - h), New List(Of NpgsqlParameter), False)
                    Case &H3 : Rpc(msg)
                    Case Else ' attention (0x06) and anything else
                        Dim w = NewWriter()
                        Done(w, &HFD, If(type = 6, &H20, 0), 0, 0)
                        Send(w)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If Pg IsNot Nothing Then Pg.Dispose()
            Tcp.Close()
        End Try
    End Sub

    ' ---- packets ----

    Function ReadMessage(ByRef type As Integer) As Byte()
        Dim ms As New MemoryStream, h(7) As Byte
        Do
            If Not ReadFull(h) Then Return Nothing
            type = h(0)
            Dim b(CInt(h(2)) * 256 + h(3) - 9) As Byte
            If Not ReadFull(b) Then Return Nothing
            ms.Write(b, 0, b.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray() ' end of message; reset bit 0x08 ignored
        Loop
    End Function

    Function ReadFull(b As Byte()) As Boolean
        Dim n = 0
        While n < b.Length
            Dim k = S.Read(b, n, b.Length - n)
            If k <= 0 Then Return False
            n += k
        End While
        Return True
    End Function

    Shared Function NewWriter() As BinaryWriter
        Return New BinaryWriter(New MemoryStream)
    End Function

    ' Sends the tokens written to w as packets of at most 4096 bytes.
    Sub Send(w As BinaryWriter)
        Dim data = CType(w.BaseStream, MemoryStream).ToArray()
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(4088, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim p(n + 7) As Byte
            p(0) = 4 : p(1) = If(last, 1, 0) : p(2) = (n + 8) >> 8 : p(3) = (n + 8) And 255 : p(6) = id And 255
            Array.Copy(data, pos, p, 8, n)
            S.Write(p, 0, p.Length)
            pos += n : id += 1
            If last Then Exit Do
        Loop
    End Sub

    ' ---- tokens ----

    Shared Sub BVar(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Shared Sub Done(w As BinaryWriter, token As Byte, status As Integer, curCmd As Integer, count As Long)
        w.Write(token) : w.Write(CUShort(status)) : w.Write(CUShort(curCmd)) : w.Write(count)
    End Sub

    Shared Sub ErrorToken(w As BinaryWriter, msg As String)
        If msg.Length > 4000 Then msg = msg.Substring(0, 4000)
        w.Write(CByte(&HAA)) : w.Write(CUShort(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + 1 + 4))
        w.Write(50000) : w.Write(CByte(1)) : w.Write(CByte(16))
        w.Write(CUShort(msg.Length)) : w.Write(Encoding.Unicode.GetBytes(msg))
        BVar(w, "") : BVar(w, "") : w.Write(1)
    End Sub

    Sub PreLogin()
        Dim w = NewWriter()
        ' option: token, offset, length (big-endian); data follows the 0xFF terminator at offset 21
        w.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF})
        w.Write(New Byte() {15, 0, 7, &HD0, 0, 0}) ' VERSION
        w.Write(New Byte() {2, 0, 0})               ' ENCRYPT_NOT_SUP, INSTOPT, MARS off
        Send(w)
    End Sub

    Sub Login(msg As Byte())
        Dim field = Function(at As Integer) Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, at), BitConverter.ToUInt16(msg, at + 2) * 2)
        Host = field(36) : User = field(40)
        Dim db = field(68)
        If db = "" Then db = "master"
        Dim w = NewWriter()
        Try
            ' No password is checked, and the database named at login is only echoed back. Each
            ' client gets a session on the single connection string given with --postgres. Real
            ' SQL Server authenticates the login and opens the database it names.
            Pg = New NpgsqlConnection(PgConnString)
            Pg.Open()
        Catch ex As Exception
            ErrorToken(w, ex.Message)
            Done(w, &HFD, 2, 0, 0)
            Send(w)
            Return
        End Try
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + db.Length * 2)) : w.Write(CByte(1)) : BVar(w, db) : w.Write(CByte(0))
        w.Write(CByte(&HE3)) : w.Write(CUShort(8)) : w.Write(CByte(7)) : w.Write(CByte(5)) : w.Write(Collation) : w.Write(CByte(0))
        Dim prog = "SQL Server"
        w.Write(CByte(&HAD)) : w.Write(CUShort(1 + 4 + 1 + prog.Length * 2 + 4)) : w.Write(CByte(1))
        w.Write(New Byte() {&H74, 0, 0, 4}) : BVar(w, prog) : w.Write(New Byte() {15, 0, 7, &HD0})
        Done(w, &HFD, 0, 0, 0)
        Send(w)
    End Sub

    ' ---- RPC: sp_executesql only ----

    Sub Rpc(msg As Byte())
        Dim r As New BinaryReader(New MemoryStream(msg))
        Dim sql As String = Nothing, ps As New List(Of NpgsqlParameter)
        Try
            r.BaseStream.Position = BitConverter.ToInt32(msg, 0) ' skip ALL_HEADERS
            Dim nameLen = r.ReadUInt16(), name = ""
            If nameLen = &HFFFF Then
                If r.ReadUInt16() = 10 Then name = "sp_executesql"
            Else
                name = Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2))
            End If
            If Not name.ToLowerInvariant().EndsWith("sp_executesql") Then Throw New NotSupportedException("only sp_executesql is supported, not " & name)
            r.ReadUInt16() ' option flags
            Dim k = 0
            While r.BaseStream.Position < msg.Length
                Dim pName = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                r.ReadByte() ' status
                Dim v = ReadValue(r)
                k += 1
                If k = 1 Then
                    sql = v
                ElseIf k > 2 Then ' param 2 holds the declarations
                    ps.Add(New NpgsqlParameter(pName.TrimStart("@"c), v))
                End If
            End While
        Catch ex As Exception
            Dim w = NewWriter()
            ErrorToken(w, ex.Message)
            Done(w, &HFE, 2, 0, 0)
            Send(w)
            Return
        End Try
        Execute(sql, ps, True)
    End Sub

    ' Reads TYPE_INFO and the value of one RPC parameter; NULL becomes DBNull.
    Shared Function ReadValue(r As BinaryReader) As Object
        Dim t = r.ReadByte()
        Select Case t
            Case &HE7 ' NVARCHAR
                r.ReadUInt16() : r.ReadBytes(5)
                Dim n = r.ReadUInt16()
                If n = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(n))
            Case &H26, &H6F ' INTN, DATETIMN
                r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(n)
                If t = &H6F Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddTicks(CLng(BitConverter.ToUInt32(b, 4) * 100000.0 / 3))
                Select Case n
                    Case 1 : Return CShort(b(0))
                    Case 2 : Return BitConverter.ToInt16(b, 0)
                    Case 4 : Return BitConverter.ToInt32(b, 0)
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                r.ReadByte() : r.ReadByte()
                Dim scale = r.ReadByte(), n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim positive = r.ReadByte() = 1
                Dim m(15) As Byte
                Array.Copy(r.ReadBytes(n - 1), m, n - 1)
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), Not positive, scale)
            Case Else
                ' Only nvarchar, integer, datetime and decimal/numeric parameters are read. Any
                ' other type, a bit or a float for instance, fails the whole call with an error,
                ' though real SQL Server accepts them.
                Throw New NotSupportedException("parameter type 0x" & Hex(t) & " is not supported")
        End Select
    End Function

    ' ---- running a statement on PostgreSQL ----

    Sub Execute(sql As String, ps As List(Of NpgsqlParameter), rpc As Boolean)
        Dim doneToken As Byte = If(rpc, &HFE, &HFD)
        Dim w = NewWriter()
        Try
            Using cmd As New NpgsqlCommand(Translate(sql, Host, User), Pg)
                cmd.Parameters.AddRange(ps.ToArray())
                Using r = cmd.ExecuteReader()
                    ' Only the first result set is sent, because the reader is never moved to a
                    ' next result. Real SQL Server returns every result set of a batch.
                    Dim rows = If(r.FieldCount > 0, WriteResult(w, r, sql), -1)
                    r.Close() ' RecordsAffected is known once the reader is closed
                    If rows >= 0 Then
                        Done(w, doneToken, &H10, &HC1, rows)
                    ElseIf r.RecordsAffected >= 0 Then
                        Done(w, doneToken, &H10, 0, r.RecordsAffected)
                    Else
                        Done(w, doneToken, 0, 0, 0)
                    End If
                End Using
            End Using
        Catch ex As Exception
            w = NewWriter()
            ErrorToken(w, ex.Message)
            Done(w, doneToken, 2, 0, 0)
        End Try
        Send(w)
    End Sub

    ' Column kinds: 0 int, 1 bigint, 2 float, 3 decimal, 4 datetime, 6 nvarchar
    ' Writes COLMETADATA and the ROW tokens; returns the row count.
    Function WriteResult(w As BinaryWriter, r As NpgsqlDataReader, sql As String) As Integer
        Dim n = r.FieldCount
        Dim kind(n - 1) As Integer, scale(n - 1) As Integer
        For i = 0 To n - 1
            Dim t = r.GetFieldType(i)
            ' Any column type other than these numbers and timestamps, a boolean for instance,
            ' goes out as nvarchar text made with the invariant culture. Real SQL Server returns
            ' the column's own type.
            kind(i) = If(t Is GetType(Short) OrElse t Is GetType(Integer), 0, If(t Is GetType(Long), 1,
                If(t Is GetType(Double) OrElse t Is GetType(Single), 2, If(t Is GetType(Decimal), 3,
                If(t Is GetType(DateTime), 4, 6)))))
        Next
        Dim rows As New List(Of Object())
        While r.Read()
            Dim v(n - 1) As Object
            r.GetValues(v)
            rows.Add(v)
            For i = 0 To n - 1
                If kind(i) = 3 AndAlso Not IsDBNull(v(i)) Then scale(i) = Math.Max(scale(i), CDec(v(i)).Scale)
            Next
        End While

        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For i = 0 To n - 1
            w.Write(0) : w.Write(CUShort(1)) ' UserType, Flags (nullable)
            Select Case kind(i)
                Case 0 : w.Write(New Byte() {&H26, 4})
                Case 1 : w.Write(New Byte() {&H26, 8})
                Case 2 : w.Write(New Byte() {&H6D, 8})
                Case 3 : w.Write(New Byte() {&H6A, 17, 38, CByte(scale(i))})
                Case 4 : w.Write(New Byte() {&H6F, 8})
                Case Else : w.Write(CByte(&HE7)) : w.Write(CUShort(8000)) : w.Write(Collation)
            End Select
            BVar(w, ColumnName(r.GetName(i), sql))
        Next

        For Each v In rows
            w.Write(CByte(&HD1))
            For i = 0 To n - 1
                Dim x = v(i)
                If IsDBNull(x) Then
                    If kind(i) = 6 Then w.Write(UShort.MaxValue) Else w.Write(CByte(0))
                    Continue For
                End If
                Select Case kind(i)
                    Case 0 : w.Write(CByte(4)) : w.Write(CInt(x))
                    Case 1 : w.Write(CByte(8)) : w.Write(CLng(x))
                    Case 2 : w.Write(CByte(8)) : w.Write(CDbl(x))
                    Case 3
                        Dim bits = Decimal.GetBits(CDec(x)), raw(15) As Byte
                        Buffer.BlockCopy(bits, 0, raw, 0, 12)
                        Dim mag = New BigInteger(raw) * BigInteger.Pow(10, scale(i) - CDec(x).Scale)
                        Dim m(15) As Byte, mb = mag.ToByteArray()
                        Array.Copy(mb, m, Math.Min(16, mb.Length))
                        w.Write(CByte(17)) : w.Write(CByte(If(bits(3) < 0, 0, 1))) : w.Write(m)
                    Case 4
                        Dim d = CDate(x)
                        Dim days = (d.Date - New DateTime(1900, 1, 1)).Days
                        Dim ticks = CLng(Math.Round(d.TimeOfDay.Ticks * 3 / 100000.0))
                        If ticks >= 25920000 Then days += 1 : ticks = 0
                        w.Write(CByte(8)) : w.Write(days) : w.Write(CUInt(ticks))
                    Case Else
                        Dim s = Convert.ToString(x, CultureInfo.InvariantCulture)
                        ' Longer text is cut to 4000 characters, where real SQL Server returns the
                        ' whole value of a long column.
                        If s.Length > 4000 Then s = s.Substring(0, 4000)
                        w.Write(CUShort(s.Length * 2)) : w.Write(Encoding.Unicode.GetBytes(s))
                End Select
            Next
        Next
        Return rows.Count
    End Function
End Class
