' Stand-in for Microsoft SQL Server, which cannot be had on these machines. A small server on 127.0.0.1
' that answers the TDS protocol of System.Data.SqlClient: PRELOGIN (no encryption), LOGIN7, SQL batches and
' RPC requests, both sp_executesql with its parameters and the stored procedures of the database script.
' Every statement runs on an in-memory SQLite database that the script builds when the server starts, so
' every answer is computed from the tables.
' Usage: SqlServer <port> <database script> [further scripts, such as rows to put into the tables]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>
''' Each client is served on its own background thread, and all of them share one in-memory SQLite
''' connection that is locked for each request, so every session reads and changes the same tables.
''' Unlike SQL Server, it checks no credentials, database name or schema.
''' </summary>
Module SqlServer

    Private Const PacketSize As Integer = 4096
    ' Latin1_General, case-insensitive, accent-sensitive, code page 1252
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly Database As New SqliteConnection("Data Source=:memory:")
    Private ReadOnly Procedures As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Sub Main(args As String())
        Database.Open()
        ' The script's batches are split on GO lines; a CREATE PROCEDURE keeps its SELECT after AS.
        For Each batch In Regex.Split(String.Join(vbLf & "GO" & vbLf, args.Skip(1).Select(AddressOf File.ReadAllText)), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            Dim procedure = Regex.Match(batch, "CREATE\s+PROCEDURE\s+\[?(\w+)\]?.*?\bAS\b(.*)", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            If procedure.Success Then
                Procedures(procedure.Groups(1).Value) = procedure.Groups(2).Value
            ElseIf batch.Trim <> "" Then
                Using command = Database.CreateCommand()
                    command.CommandText = batch
                    command.ExecuteNonQuery()
                End Using
            End If
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & args(0))
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            session.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim message = ReadMessage(stream, type)
                    Select Case type
                        Case &H12 ' PRELOGIN: version 15.0.2000, encryption not supported, no instance, no MARS
                            Send(stream, New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                                                     15, 0, 7, &HD0, 0, 0, 2, 0, 0})
                        Case &H10
                            Send(stream, Login(message))
                        Case &H1
                            Dim headers = BitConverter.ToInt32(message, 0)
                            Send(stream, Execute(Encoding.Unicode.GetString(message, headers, message.Length - headers), {}, False))
                        Case &H3
                            Send(stream, Rpc(message))
                        Case &H6 ' attention: the request has already been answered
                            Send(stream, Tokens(Sub(w) Done(w, &HFD, &H20, 0)))
                    End Select
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Private Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            stream.ReadExactly(header)
            type = header(0)
            Dim payload(header(2) * 256 + header(3) - 9) As Byte
            stream.ReadExactly(payload)
            message.Write(payload)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    ' Sends a reply as tabular-result packets of at most PacketSize bytes.
    Private Sub Send(stream As Stream, payload As Byte())
        Dim offset = 0
        Dim last As Boolean
        Do
            Dim size = Math.Min(PacketSize - 8, payload.Length - offset)
            last = offset + size = payload.Length
            stream.Write(New Byte() {4, If(last, 1, 0), (size + 8) >> 8, (size + 8) And 255, 0, 0, 1, 0})
            stream.Write(payload, offset, size)
            offset += size
        Loop Until last
    End Sub

    Private Function Tokens(write As Action(Of BinaryWriter)) As Byte()
        Using buffer As New MemoryStream, w As New BinaryWriter(buffer)
            write(w)
            w.Flush()
            Return buffer.ToArray()
        End Using
    End Function

    ' Any user and password are taken. The reply names the database that the login asks for.
    Private Function Login(message As Byte()) As Byte()
        ' Any database name is accepted and echoed back, whereas SQL Server refuses a login to a
        ' database it does not have.
        Dim database = Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), BitConverter.ToUInt16(message, 70) * 2)
        Dim name = "SQL Server stand-in"
        Return Tokens(Sub(w)
                          EnvChange(w, 1, database)
                          w.Write(CByte(&HE3)) : w.Write(CUShort(8)) : w.Write(CByte(7)) : w.Write(CByte(5)) : w.Write(Collation) : w.Write(CByte(0))
                          ' The packet size is fixed at 4096 whatever size the login requested,
                          ' whereas SQL Server grants the size the client asks for.
                          EnvChange(w, 4, PacketSize.ToString())
                          w.Write(CByte(&HAD)) : w.Write(CUShort(10 + name.Length * 2)) : w.Write(CByte(1))
                          w.Write(New Byte() {&H74, 0, 0, 4}) : WriteName(w, name) : w.Write(New Byte() {15, 0, 7, &HD0})
                          Done(w, &HFD, 0, 0)
                      End Sub)
    End Function

    ' An RPC names sp_executesql by its number (its first two parameters are the statement and the
    ' declarations) or a procedure of the script by its name.
    Private Function Rpc(message As Byte()) As Byte()
        Dim sql As String = Nothing
        Dim parameters As New List(Of KeyValuePair(Of String, Object))
        Try
            Dim pos = BitConverter.ToInt32(message, 0)
            Dim nameLength = BitConverter.ToUInt16(message, pos)
            Dim procedure = If(nameLength = &HFFFF, Nothing, Encoding.Unicode.GetString(message, pos + 2, nameLength * 2))
            pos += If(procedure Is Nothing, 4, 2 + nameLength * 2) + 2
            While pos < message.Length
                Dim name = Encoding.Unicode.GetString(message, pos + 1, message(pos) * 2)
                pos += 2 + message(pos) * 2
                parameters.Add(New KeyValuePair(Of String, Object)(name, ReadValue(message, pos)))
            End While
            If procedure Is Nothing Then
                sql = parameters(0).Value
                parameters.RemoveRange(0, 2)
            Else
                ' Only the last part of the name is kept, so a schema or database prefix is
                ' ignored, unlike SQL Server.
                procedure = procedure.Replace("[", "").Replace("]", "").Split("."c).Last()
                If Not Procedures.TryGetValue(procedure, sql) Then Throw New ArgumentException("Could not find stored procedure '" & procedure & "'.")
            End If
        Catch ex As Exception
            Return Tokens(Sub(w) Failed(w, ex.Message, &HFE))
        End Try
        Return Execute(sql, parameters, True)
    End Function

    Private Function ReadValue(data As Byte(), ByRef pos As Integer) As Object
        Dim type = data(pos)
        Select Case type
            Case &H26, &H6D ' INTN, FLTN
                Dim length = data(pos + 2)
                pos += 3 + length
                Select Case length
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CLng(data(pos - 1))
                    Case 2 : Return CLng(BitConverter.ToInt16(data, pos - 2))
                    Case 4 : Return If(type = &H26, CObj(CLng(BitConverter.ToInt32(data, pos - 4))), CDbl(BitConverter.ToSingle(data, pos - 4)))
                    Case Else : Return If(type = &H26, CObj(BitConverter.ToInt64(data, pos - 8)), BitConverter.ToDouble(data, pos - 8))
                End Select
            Case &HA7, &HAF, &HE7, &HEF ' VARCHAR, CHAR, NVARCHAR, NCHAR
                Dim maxLength = BitConverter.ToUInt16(data, pos + 1)
                pos += 8
                Dim bytes As New MemoryStream
                If maxLength = &HFFFF Then ' (MAX): a total length, then chunks up to an empty one
                    If BitConverter.ToInt64(data, pos) = -1 Then pos += 8 : Return DBNull.Value
                    pos += 8
                    Do
                        Dim chunk = BitConverter.ToInt32(data, pos)
                        bytes.Write(data, pos + 4, chunk)
                        pos += 4 + chunk
                        If chunk = 0 Then Exit Do
                    Loop
                Else
                    Dim length = BitConverter.ToUInt16(data, pos)
                    pos += 2
                    If length = &HFFFF Then Return DBNull.Value
                    bytes.Write(data, pos, length)
                    pos += length
                End If
                Return If(type >= &HE7, Encoding.Unicode, Encoding.Latin1).GetString(bytes.ToArray())
        End Select
        ' Only integer, float and character parameters are read here, so datetime, decimal, bit
        ' and other types that SQL Server accepts end in this exception.
        Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not supported.")
    End Function

    ' Runs the statements with the parameters bound by name. SQLite has no ISNULL(a, b), so it becomes
    ' IFNULL. Each result set goes out as COLMETADATA, ROW tokens and a DONE with its row count, inside a
    ' procedure as DONEINPROC followed by RETURNSTATUS and DONEPROC.
    Private Function Execute(sql As String, parameters As IEnumerable(Of KeyValuePair(Of String, Object)), rpc As Boolean) As Byte()
        Dim doneToken As Byte = If(rpc, &HFF, &HFD)
        Try
            SyncLock Database
                Using command = Database.CreateCommand()
                    command.CommandText = Regex.Replace(sql, "\bISNULL\s*\(", "IFNULL(", RegexOptions.IgnoreCase)
                    For Each parameter In parameters
                        command.Parameters.AddWithValue(parameter.Key, parameter.Value)
                    Next
                    Using reader = command.ExecuteReader()
                        Dim results As New List(Of Byte())
                        Do
                            If reader.FieldCount > 0 Then results.Add(Result(reader, doneToken))
                        Loop While reader.NextResult()
                        Return Tokens(Sub(w)
                                          results.ForEach(Sub(result) w.Write(result))
                                          Done(w, doneToken, If(reader.RecordsAffected >= 0, &H10, 0), Math.Max(reader.RecordsAffected, 0))
                                          If rpc Then
                                              ' The return status sent is always 0, whereas SQL
                                              ' Server sends the procedure's RETURN value.
                                              w.Write(CByte(&H79)) : w.Write(0)
                                              Done(w, &HFE, 0, 0)
                                          End If
                                      End Sub)
                    End Using
                End Using
            End SyncLock
        Catch ex As Exception
            Return Tokens(Sub(w) Failed(w, ex.Message, If(rpc, &HFE, &HFD)))
        End Try
    End Function

    ' A column's type follows its values: integers, else numbers, else text.
    Private Function Result(reader As SqliteDataReader, doneToken As Byte) As Byte()
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim values(reader.FieldCount - 1) As Object
            reader.GetValues(values)
            rows.Add(values)
        End While
        Dim types(reader.FieldCount - 1) As Byte
        For c = 0 To reader.FieldCount - 1
            Dim column = c
            Dim present = rows.Select(Function(row) row(column)).Where(Function(value) Not IsDBNull(value)).ToList()
            ' Columns reach SqlClient only as bigint, float or nvarchar, so a date, decimal or bit
            ' column reads back as text or a number rather than the type SQL Server would report.
            types(c) = If(present.Count = 0 OrElse present.Any(Function(value) TypeOf value Is String OrElse TypeOf value Is Byte()), &HE7,
                          If(present.All(Function(value) TypeOf value Is Long), &H26, &H6D))
        Next
        Return Tokens(Sub(w)
                          w.Write(CByte(&H81)) : w.Write(CUShort(reader.FieldCount))
                          For c = 0 To reader.FieldCount - 1
                              w.Write(0) : w.Write(CUShort(1)) : w.Write(types(c))
                              If types(c) = &HE7 Then w.Write(CUShort(8000)) : w.Write(Collation) Else w.Write(CByte(8))
                              WriteName(w, reader.GetName(c))
                          Next
                          For Each row In rows
                              w.Write(CByte(&HD1))
                              For c = 0 To row.Length - 1
                                  If types(c) = &HE7 Then
                                      Dim text = If(IsDBNull(row(c)), Nothing, Encoding.Unicode.GetBytes(Convert.ToString(row(c), Globalization.CultureInfo.InvariantCulture)))
                                      w.Write(CUShort(If(text Is Nothing, &HFFFF, text.Length)))
                                      If text IsNot Nothing Then w.Write(text)
                                  ElseIf IsDBNull(row(c)) Then
                                      w.Write(CByte(0))
                                  Else
                                      w.Write(CByte(8))
                                      If types(c) = &H26 Then w.Write(CLng(row(c))) Else w.Write(CDbl(row(c)))
                                  End If
                              Next
                          Next
                          Done(w, doneToken, &H11, rows.Count)
                      End Sub)
    End Function

    Private Sub Done(w As BinaryWriter, token As Byte, status As UShort, count As Long)
        w.Write(token) : w.Write(status) : w.Write(CUShort(&HC1)) : w.Write(count)
    End Sub

    ' An ERROR token of severity 16, which SqlClient raises as an SqlException, and the DONE that ends it.
    Private Sub Failed(w As BinaryWriter, message As String, doneToken As Byte)
        Dim server = "127.0.0.1"
        w.Write(CByte(&HAA)) : w.Write(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        ' Error number 50000, state 1 and severity 16 are fixed, whereas SQL Server reports the
        ' actual error number, so SqlException.Number is always 50000 here.
        w.Write(50000) : w.Write(CByte(1)) : w.Write(CByte(16))
        w.Write(CUShort(message.Length)) : w.Write(Encoding.Unicode.GetBytes(message))
        WriteName(w, server) : WriteName(w, "") : w.Write(1)
        Done(w, doneToken, 2, 0)
    End Sub

    Private Sub EnvChange(w As BinaryWriter, type As Byte, value As String)
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + value.Length * 2)) : w.Write(type) : WriteName(w, value) : w.Write(CByte(0))
    End Sub

    Private Sub WriteName(w As BinaryWriter, name As String)
        w.Write(CByte(name.Length)) : w.Write(Encoding.Unicode.GetBytes(name))
    End Sub

End Module
