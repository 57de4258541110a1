' Small working SQL Server replacement (a stand-in, not SQL Server): loads the given SQL files
' into an in-memory SQLite database and speaks as much TDS as System.Data.SqlClient needs.
' Start: mono SqlServer.exe PORT FILE...
Module SqlServer
    Private ReadOnly Db As New SqliteConnection("Data Source=:memory:")
    Private ReadOnly Procedures As New Dictionary(Of String, Match)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly ProcedurePattern As New Regex("^\s*CREATE\s+PROC(?:EDURE)?\s+(\w+)(.*?)\bAS\b(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    Sub Main(ByVal args As String())
        Db.Open()
        For Each file In args.Skip(1)
            For Each batch In Regex.Split(IO.File.ReadAllText(file), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                Dim procedure = ProcedurePattern.Match(batch)
                If procedure.Success Then
                    Procedures(procedure.Groups(1).Value) = procedure
                ElseIf batch.Trim() <> "" Then
                    Execute(batch).Dispose()
                End If
            Next
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client.GetStream())) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ' "exec NAME arg, ..." runs a loaded procedure with the arguments bound by position.
    Private Function Execute(ByVal sql As String) As SqliteDataReader
        Dim command As New SqliteCommand(sql, Db)
        Dim exec = Regex.Match(sql, "^\s*exec(?:ute)?\s+(\w+)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If exec.Success Then
            If Not Procedures.ContainsKey(exec.Groups(1).Value) Then Throw New InvalidOperationException("Could not find stored procedure '" & exec.Groups(1).Value & "'.")
            Dim procedure = Procedures(exec.Groups(1).Value)
            command.CommandText = procedure.Groups(3).Value
            Dim parameters = Regex.Matches(procedure.Groups(2).Value, "(@\w+)\s+(\w+)")
            Dim arguments = Regex.Matches(exec.Groups(2).Value, "'([^']*)'|[^,\s]+")
            ' Arguments bind only by position, and surplus ones are dropped silently; SQL Server
            ' also accepts named arguments and rejects too many.
            For i = 0 To Math.Min(parameters.Count, arguments.Count) - 1
                Dim value As Object = arguments(i).Groups(1).Value
                Dim number As Long
                If Not arguments(i).Groups(1).Success Then
                    value = If(Long.TryParse(arguments(i).Value, number), number, Double.Parse(arguments(i).Value, Globalization.CultureInfo.InvariantCulture))
                ElseIf parameters(i).Groups(2).Value.ToLower() = "datetime" Then
                    ' Quoted datetime arguments must be MM/dd/yyyy here and are rewritten as
                    ' yyyy-MM-dd text, whereas SQL Server accepts other date formats as well.
                    value = Date.ParseExact(value, "MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture).ToString("yyyy-MM-dd")
                End If
                command.Parameters.AddWithValue(parameters(i).Groups(1).Value, value)
            Next
        End If
        Return command.ExecuteReader()
    End Function

    Private Sub Serve(ByVal stream As NetworkStream)
        Try
            Do
                Dim type = 0
                Dim message As New MemoryStream
                Dim header(7) As Byte
                Do
                    ReadFully(stream, header)
                    Dim body((header(2) * 256 + header(3)) - 9) As Byte
                    ReadFully(stream, body)
                    message.Write(body, 0, body.Length)
                    type = header(0)
                Loop Until (header(1) And 1) = 1
                Dim reply As New BinaryWriter(New MemoryStream, Encoding.Unicode)
                Select Case type
                    Case &H12 ' PRELOGIN: VERSION, ENCRYPTION not supported, INSTOPT, THREADID, MARS off
                        reply.Write(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                                                14, 0, 0, 0, 0, 0, 2, 0, 0})
                    Case &H10 ' LOGIN7
                        reply.Write(New Byte() {&HAD, 28, 0, 1, &H74, 0, 0, 4, 9})
                        reply.Write("SqlServer".ToCharArray())
                        reply.Write(New Byte() {14, 0, 0, 0})
                        WriteDone(reply, 0, 0)
                    Case &H1 ' SQL batch: ALL_HEADERS, then the text
                        Dim data = message.ToArray()
                        Dim sql = Encoding.Unicode.GetString(data, BitConverter.ToInt32(data, 0), data.Length - BitConverter.ToInt32(data, 0))
                        Try
                            WriteResults(reply, sql)
                        Catch ex As Exception ' ERROR: number, state, class 16, message, no server or procedure name, line
                            reply.BaseStream.SetLength(0)
                            reply.Write(CByte(&HAA))
                            reply.Write(CShort(14 + ex.Message.Length * 2))
                            ' Every failure is reported as error number 50000 whatever its cause,
                            ' while SQL Server sends a number specific to each error.
                            reply.Write(50000)
                            reply.Write(New Byte() {1, 16})
                            reply.Write(CShort(ex.Message.Length))
                            reply.Write(ex.Message.ToCharArray())
                            reply.Write(New Byte() {0, 0, 0, 0, 0, 0})
                            WriteDone(reply, 2, 0)
                        End Try
                End Select
                Send(stream, CType(reply.BaseStream, MemoryStream).ToArray())
            Loop
        Catch ex As IOException
        Finally
            stream.Close()
        End Try
    End Sub

    ' Each SELECT gives one result set; column types are taken from the values.
    Private Sub WriteResults(ByVal reply As BinaryWriter, ByVal sql As String)
        Dim sets As New List(Of Object())
        ' The one in-memory database is locked for each whole batch, so connections run strictly
        ' one at a time, unlike SQL Server.
        SyncLock Db
            Using reader = Execute(sql)
                Do
                    If reader.FieldCount = 0 Then Continue Do
                    Dim names = Enumerable.Range(0, reader.FieldCount).Select(AddressOf reader.GetName).ToArray()
                    Dim rows As New List(Of Object())
                    While reader.Read()
                        Dim row(names.Length - 1) As Object
                        reader.GetValues(row)
                        rows.Add(row)
                    End While
                    sets.Add({names, rows})
                Loop While reader.NextResult()
            End Using
        End SyncLock
        For Each resultSet In sets
            Dim names As String() = resultSet(0)
            Dim rows As List(Of Object()) = resultSet(1)
            Dim kinds(names.Length - 1) As Char
            reply.Write(CByte(&H81))
            reply.Write(CShort(names.Length))
            For i = 0 To names.Length - 1
                Dim first = rows.Select(Function(r) r(i)).FirstOrDefault(Function(v) Not IsDBNull(v))
                ' Column types come from the first non-null value only: integers go out as 8-byte
                ' integers, floats and decimals as 8-byte floats, all else (dates included) as
                ' text, unlike SQL Server, which sends each column's declared type.
                kinds(i) = If(TypeOf first Is Long OrElse TypeOf first Is Integer OrElse TypeOf first Is Short, "I"c,
                           If(TypeOf first Is Double OrElse TypeOf first Is Single OrElse TypeOf first Is Decimal, "F"c, "S"c))
                reply.Write(0)
                reply.Write(CShort(9))
                Select Case kinds(i)
                    Case "I"c : reply.Write(New Byte() {&H26, 8})
                    Case "F"c : reply.Write(New Byte() {&H6D, 8})
                    Case Else : reply.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
                End Select
                reply.Write(CByte(names(i).Length))
                reply.Write(names(i).ToCharArray())
            Next
            For Each row In rows
                reply.Write(CByte(&HD1))
                For i = 0 To names.Length - 1
                    If IsDBNull(row(i)) Then
                        If kinds(i) = "S"c Then reply.Write(CUShort(&HFFFF)) Else reply.Write(CByte(0))
                    ElseIf kinds(i) = "I"c Then
                        reply.Write(CByte(8))
                        reply.Write(CLng(row(i)))
                    ElseIf kinds(i) = "F"c Then
                        reply.Write(CByte(8))
                        reply.Write(CDbl(row(i)))
                    Else
                        Dim text = If(TypeOf row(i) Is Date, CDate(row(i)).ToString("yyyy-MM-dd"), Convert.ToString(row(i), Globalization.CultureInfo.InvariantCulture))
                        reply.Write(CShort(text.Length * 2))
                        reply.Write(text.ToCharArray())
                    End If
                Next
            Next
            WriteDone(reply, If(resultSet Is sets.Last(), &H10, &H11), rows.Count)
        Next
        If sets.Count = 0 Then WriteDone(reply, 0, 0)
    End Sub

    Private Sub WriteDone(ByVal reply As BinaryWriter, ByVal status As Short, ByVal count As Long)
        reply.Write(CByte(&HFD))
        reply.Write(status)
        reply.Write(CShort(0))
        reply.Write(count)
    End Sub

    Private Sub Send(ByVal stream As Stream, ByVal payload As Byte())
        Dim offset = 0
        Dim packet = 1
        Do
            Dim size = Math.Min(4088, payload.Length - offset)
            Dim last = offset + size = payload.Length
            stream.Write(New Byte() {4, If(last, 1, 0), CByte((size + 8) \ 256), CByte((size + 8) Mod 256), 0, 51, CByte(packet Mod 256), 0}, 0, 8)
            stream.Write(payload, offset, size)
            offset += size
            packet += 1
        Loop Until offset = payload.Length
    End Sub

    Private Sub ReadFully(ByVal stream As Stream, ByVal buffer As Byte())
        Dim read = 0
        While read < buffer.Length
            Dim count = stream.Read(buffer, read, buffer.Length - read)
            If count = 0 Then Throw New IOException("closed")
            read += count
        End While
    End Sub
End Module
