' Stand-in for SQL Server. It answers Mono's System.Data.SqlClient on 127.0.0.1 in the part of
' SQL Server's protocol (TDS) that the client uses: pre-login, login, SQL batches, sp_executesql
' with parameters, result sets, row counts and errors. Each statement runs in SQLite over a
' database file, with what SQLite lacks of T-SQL translated.
' Arguments: port, database file, then T-SQL files that are run when the file is new.

Module SqlServer
    Private DbPath As String
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(ByVal args As String())
        DbPath = args(1)
        Dim fresh As Boolean = Not File.Exists(DbPath)
        Using db As SqliteConnection = Open()
            For i As Integer = 2 To If(fresh, args.Length - 1, 1)
                Using cmd As SqliteCommand = db.CreateCommand()
                    cmd.CommandText = Translate(File.ReadAllText(args(i)))
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Private Function Open() As SqliteConnection
        Open = New SqliteConnection("Data Source=" & DbPath)
        Open.Open()
    End Function

    ' T-SQL that SQLite lacks: the dbo schema, N'' literals, IDENTITY and (MAX) lengths
    Private Function Translate(ByVal sql As String) As String
        sql = Regex.Replace(sql, "\[?dbo\]?\.", "", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bN'", "'")
        ' Only these four rewrites are made, and they apply to the whole text, string literals
        ' included. Other T-SQL, such as TOP or GETDATE(), reaches SQLite unchanged and fails
        ' there, whereas SQL Server runs it.
        sql = Regex.Replace(sql, "\bINT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        Return Regex.Replace(sql, "\(\s*MAX\s*\)", "", RegexOptions.IgnoreCase)
    End Function

    Private Sub Serve(ByVal client As TcpClient)
        Using c As TcpClient = client, stream As NetworkStream = client.GetStream(), db As SqliteConnection = Open()
            Do
                Dim type As Byte
                Dim msg As Byte() = ReadMessage(stream, type)
                If msg Is Nothing Then Exit Do
                Dim out As New BinaryWriter(New MemoryStream())
                Select Case type
                    Case &H12 ' Pre-login: version, no encryption, no instance, no thread id, no MARS
                        out.Write(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2, 0, 0})
                    Case &H10 ' Login: database, collation, login ack
                        ' Any login is accepted without checking the user name or password, and
                        ' the database is always Travel_System_Centralized. SQL Server checks the
                        ' credentials and refuses a wrong login.
                        EnvChange(out, 1, BVarChar("Travel_System_Centralized"), BVarChar(""))
                        EnvChange(out, 7, New Byte() {5}.Concat(Collation).ToArray(), New Byte() {0})
                        Dim ack As New BinaryWriter(New MemoryStream())
                        ack.Write(CByte(1))
                        ack.Write(New Byte() {&H74, 0, 0, 4})
                        ack.Write(BVarChar("SQL Server stand-in"))
                        ack.Write(New Byte() {16, 0, 0, 0})
                        Token(out, &HAD, ack)
                        Done(out, &HFD, 0, 0, 0)
                    Case &H1 ' SQL batch
                        Dim headers As Integer = BitConverter.ToInt32(msg, 0)
                        Run(db, Encoding.Unicode.GetString(msg, headers, msg.Length - headers), Nothing, out)
                    Case &H3 ' RPC: sp_executesql with the statement, its declarations and the values
                        Dim r As New BinaryReader(New MemoryStream(msg))
                        r.ReadBytes(r.ReadInt32() - 4)
                        r.ReadBytes(6)
                        Dim values As New List(Of KeyValuePair(Of String, Object))
                        While r.BaseStream.Position < r.BaseStream.Length
                            Dim name As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                            r.ReadByte()
                            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
                        End While
                        ' Every RPC runs as sp_executesql, whatever procedure it names. values(1),
                        ' the declarations, is dropped, so parameter types go unchecked, while SQL
                        ' Server runs the named procedure and checks the values against the
                        ' declared types.
                        Run(db, values(0).Value, values.Skip(2), out)
                        If out.BaseStream.Length > 0 AndAlso Not HasError(out) Then
                            out.Write(CByte(&H79))
                            out.Write(0)
                            Done(out, &HFE, 0, 0, 0)
                        End If
                    Case Else ' Attention: acknowledge
                        Done(out, &HFD, &H20, 0, 0)
                End Select
                Send(stream, &H4, CType(out.BaseStream, MemoryStream).ToArray())
            Loop
        End Using
    End Sub

    Private Function HasError(ByVal out As BinaryWriter) As Boolean
        Return CType(out.BaseStream, MemoryStream).ToArray()(0) = &HAA
    End Function

    ' One message of one or more packets; Nothing when the client has gone
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim data As New MemoryStream()
        Do
            Dim header As Byte() = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim body As Byte() = ReadExactly(stream, header(2) * 256 + header(3) - 8)
            If body Is Nothing Then Return Nothing
            data.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return data.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim got As Integer = 0
        While got < count
            Dim n As Integer = stream.Read(buffer, got, count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buffer
    End Function

    Private Sub Send(ByVal stream As Stream, ByVal type As Byte, ByVal data As Byte())
        Const Size As Integer = 4088
        Dim offset As Integer = 0
        Dim id As Byte = 1
        Do
            Dim n As Integer = Math.Min(Size, data.Length - offset)
            Dim last As Boolean = offset + n = data.Length
            stream.Write(New Byte() {type, If(last, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, id, 0}, 0, 8)
            stream.Write(data, offset, n)
            offset += n
            id = CByte((id + 1) And 255)
            If last Then Exit Do
        Loop
    End Sub

    ' A parameter's value after its TYPE_INFO
    Private Function ReadValue(ByVal r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &HE7 ' NVARCHAR
                Dim max As Integer = r.ReadUInt16()
                r.ReadBytes(5)
                If max = &HFFFF Then ' PLP chunks
                    If r.ReadUInt64() = UInt64.MaxValue Then Return DBNull.Value
                    Dim text As New MemoryStream()
                    Do
                        Dim chunk As Integer = r.ReadInt32()
                        If chunk = 0 Then Exit Do
                        text.Write(r.ReadBytes(chunk), 0, chunk)
                    Loop
                    Return Encoding.Unicode.GetString(text.ToArray())
                End If
                Dim length As Integer = r.ReadUInt16()
                If length = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(length))
            Case &H68, &H26, &H6F, &H6D ' BITN, INTN, DATETIMN, FLTN
                r.ReadByte()
                Dim length As Integer = r.ReadByte()
                Dim bytes As Byte() = r.ReadBytes(length)
                If length = 0 Then Return DBNull.Value
                If type = &H68 Then Return bytes(0) <> 0
                If type = &H6D Then Return If(length = 8, BitConverter.ToDouble(bytes, 0), CDbl(BitConverter.ToSingle(bytes, 0)))
                If type = &H6F Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(bytes, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(bytes, 4) * 10 / 3.0))
                If length = 8 Then Return BitConverter.ToInt64(bytes, 0)
                If length = 4 Then Return BitConverter.ToInt32(bytes, 0)
                If length = 2 Then Return CInt(BitConverter.ToInt16(bytes, 0))
                Return CInt(bytes(0))
        End Select
        ' Only these five parameter types are read here. Any other type raises
        ' NotSupportedException, while SQL Server accepts types such as decimal or varbinary.
        Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2"))
    End Function

    ' Run a statement in SQLite and write its result set or row count, or its error
    Private Sub Run(ByVal db As SqliteConnection, ByVal sql As String, ByVal values As IEnumerable(Of KeyValuePair(Of String, Object)), ByVal out As BinaryWriter)
        Dim inProc As Boolean = values IsNot Nothing
        Try
            Using cmd As SqliteCommand = db.CreateCommand()
                cmd.CommandText = Translate(sql)
                If inProc Then
                    For Each v As KeyValuePair(Of String, Object) In values
                        cmd.Parameters.AddWithValue(v.Key, v.Value)
                    Next
                End If
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    If r.FieldCount = 0 Then
                        Done(out, If(inProc, &HFF, &HFD), &H10, 0, r.RecordsAffected)
                        Exit Sub
                    End If
                    Dim types(r.FieldCount - 1) As String
                    Dim rows As New List(Of Object())
                    While r.Read()
                        If rows.Count = 0 Then
                            For i As Integer = 0 To r.FieldCount - 1
                                types(i) = r.GetDataTypeName(i).ToUpperInvariant()
                            Next
                        End If
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        rows.Add(row)
                    End While
                    WriteResult(out, r, types, rows)
                    Done(out, If(inProc, &HFF, &HFD), &H10, &HC1, rows.Count)
                End Using
            End Using
        Catch ex As Exception
            CType(out.BaseStream, MemoryStream).SetLength(0)
            Dim err As New BinaryWriter(New MemoryStream())
            ' Every failure becomes error 50000, state 1, severity 16, carrying SQLite's message,
            ' and any result written so far is discarded. SQL Server sends its own error number
            ' and text.
            err.Write(50000)
            err.Write(CByte(1))
            err.Write(CByte(16))
            err.Write(CUShort(ex.Message.Length))
            err.Write(Encoding.Unicode.GetBytes(ex.Message))
            err.Write(BVarChar("SqlServer"))
            err.Write(BVarChar(""))
            err.Write(1)
            Token(out, &HAA, err)
            Done(out, &HFD, 2, 0, 0)
        End Try
    End Sub

    ' The TDS type of a column: from its declared type, else from its values
    Private Function ColumnType(ByVal decl As String) As Byte
        If decl = "BIT" Then Return &H68
        If decl.Contains("INT") Then Return &H26
        If decl.Contains("DATE") OrElse decl.Contains("TIME") Then Return &H6F
        ' DECIMAL and NUMERIC columns go out as FLTN doubles, so the client reads Double, not the
        ' Decimal SQL Server returns for them.
        If decl = "REAL" OrElse decl.Contains("FLOA") OrElse decl.Contains("DOUB") OrElse decl.Contains("NUMERIC") OrElse decl.Contains("DECIMAL") Then Return &H6D
        Return &HE7
    End Function

    Private Sub WriteResult(ByVal out As BinaryWriter, ByVal r As SqliteDataReader, ByVal types As String(), ByVal rows As List(Of Object()))
        out.Write(CByte(&H81))
        out.Write(CUShort(r.FieldCount))
        Dim tds(r.FieldCount - 1) As Byte, size(r.FieldCount - 1) As Byte
        For i As Integer = 0 To r.FieldCount - 1
            If types(i) Is Nothing Then ' No rows: the declared type, if any
                Try
                    types(i) = r.GetDataTypeName(i).ToUpperInvariant()
                Catch ex As InvalidOperationException
                    types(i) = ""
                End Try
            End If
            tds(i) = ColumnType(types(i))
            ' TINYINT and SMALLINT match INT here and are described as 4 bytes, whereas SQL Server
            ' sends them as 1 and 2 bytes.
            size(i) = If(tds(i) = &H68, 1, If(tds(i) = &H26 AndAlso types(i) <> "BIGINT", 4, 8))
            out.Write(0)
            out.Write(CUShort(1))
            out.Write(tds(i))
            If tds(i) = &HE7 Then
                ' Every text column is described with a maximum of 8000 bytes, whatever its
                ' declared length, unlike SQL Server, which reports each column's own length.
                out.Write(CUShort(8000))
                out.Write(Collation)
            Else
                out.Write(size(i))
            End If
            out.Write(BVarChar(r.GetName(i)))
        Next
        For Each row As Object() In rows
            out.Write(CByte(&HD1))
            For i As Integer = 0 To row.Length - 1
                Dim v As Object = row(i)
                If IsDBNull(v) Then
                    If tds(i) = &HE7 Then out.Write(CUShort(&HFFFF)) Else out.Write(CByte(0))
                    Continue For
                End If
                Select Case tds(i)
                    Case &HE7
                        Dim bytes As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture))
                        out.Write(CUShort(bytes.Length))
                        out.Write(bytes)
                    Case &H68
                        out.Write(CByte(1))
                        out.Write(CByte(If(Convert.ToInt64(v) <> 0, 1, 0)))
                    Case &H26
                        out.Write(size(i))
                        If size(i) = 4 Then out.Write(Convert.ToInt32(v)) Else out.Write(Convert.ToInt64(v))
                    Case &H6D
                        out.Write(CByte(8))
                        out.Write(Convert.ToDouble(v, CultureInfo.InvariantCulture))
                    Case &H6F
                        Dim d As DateTime = DateTime.Parse(Convert.ToString(v), CultureInfo.InvariantCulture)
                        out.Write(CByte(8))
                        out.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                        out.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 3 / 10)))
                End Select
            Next
        Next
    End Sub

    Private Function BVarChar(ByVal s As String) As Byte()
        Return New Byte() {CByte(s.Length)}.Concat(Encoding.Unicode.GetBytes(s)).ToArray()
    End Function

    Private Sub Token(ByVal out As BinaryWriter, ByVal type As Byte, ByVal body As BinaryWriter)
        Dim bytes As Byte() = CType(body.BaseStream, MemoryStream).ToArray()
        out.Write(type)
        out.Write(CUShort(bytes.Length))
        out.Write(bytes)
    End Sub

    Private Sub EnvChange(ByVal out As BinaryWriter, ByVal type As Byte, ByVal newValue As Byte(), ByVal oldValue As Byte())
        Dim body As New BinaryWriter(New MemoryStream())
        body.Write(type)
        body.Write(newValue)
        body.Write(oldValue)
        Token(out, &HE3, body)
    End Sub

    ' DONE, DONEINPROC or DONEPROC
    Private Sub Done(ByVal out As BinaryWriter, ByVal type As Byte, ByVal status As UShort, ByVal curCmd As UShort, ByVal count As Long)
        out.Write(type)
        out.Write(status)
        out.Write(curCmd)
        out.Write(count)
    End Sub
End Module
