' Stand-in for SQL Server: answers the part of TDS 7.4 that Mono's SqlClient uses (PRELOGIN,
' LOGIN7, SQL batch, RPC sp_executesql with int and nvarchar parameters) and runs each statement
' on an in-memory SQLite database loaded from a .sql script. Any login is accepted.
Public Class Server
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly listener As TcpListener
    Private ReadOnly db As New SqliteConnection("Data Source=:memory:")

    Public Sub New(port As Integer, scriptPath As String)
        db.Open()
        Using command As New SqliteCommand(File.ReadAllText(scriptPath), db)
            command.ExecuteNonQuery()
        End Using
        listener = New TcpListener(IPAddress.Loopback, port)
    End Sub

    Public Sub Start()
        listener.Start()
        Dim acceptor As New Thread(AddressOf AcceptClients) With {.IsBackground = True}
        acceptor.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
        SyncLock db
            db.Close()
        End SyncLock
    End Sub

    Private Sub AcceptClients()
        Try
            Do
                Dim client = listener.AcceptTcpClient()
                Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                worker.Start()
            Loop
        Catch ex As SocketException
            ' The listener was stopped.
        End Try
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim message = ReadMessage(stream, type)
                    ' Other packet types, such as attention (0x06), get no reply here, whereas SQL
                    ' Server acknowledges an attention with a DONE token that carries the
                    ' attention bit.
                    Select Case type
                        Case &H12
                            ' The PRELOGIN reply is a fixed byte array whatever options the client
                            ' sends, while SQL Server builds its answer from the request and its
                            ' own settings.
                            Send(stream, {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 0, 0, 0, 0, 2})
                        Case &H10
                            Send(stream, LoginReply())
                        Case &H1
                            Dim headers = BitConverter.ToInt32(message, 0)
                            Send(stream, Execute(Encoding.Unicode.GetString(message, headers, message.Length - headers), New List(Of SqliteParameter), &HFD))
                        Case &H3
                            Send(stream, ExecuteRpc(message))
                    End Select
                Loop
            Catch ex As IOException
                ' The client closed the connection.
            End Try
        End Using
    End Sub

    Private Shared Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header As Byte()
        Do
            header = ReadExactly(stream, 8)
            type = header(0)
            Dim length = header(2) * 256 + header(3) - 8
            message.Write(ReadExactly(stream, length), 0, length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Shared Function ReadExactly(stream As Stream, count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done = 0
        While done < count
            Dim read = stream.Read(buffer, done, count - done)
            If read = 0 Then Throw New EndOfStreamException()
            done += read
        End While
        Return buffer
    End Function

    ' Sends a reply in packets of at most 4096 bytes.
    Private Shared Sub Send(stream As Stream, data As Byte())
        Dim offset = 0
        Dim packetId As Byte = 1
        Do
            Dim size = Math.Min(4088, data.Length - offset)
            Dim last = offset + size = data.Length
            Dim length = size + 8
            stream.Write({4, If(last, 1, 0), length \ 256, length Mod 256, 0, 0, packetId, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetId = CByte((packetId + 1) Mod 256)
        Loop Until offset = data.Length
    End Sub

    Private Shared Function LoginReply() As Byte()
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        w.Write(CByte(&HAD)) : w.Write(CUShort(1 + 4 + 1 + 12 + 4))
        w.Write(New Byte() {1, &H74, 0, 0, 4})
        WriteBVarchar(w, "SQLite")
        w.Write(New Byte() {15, 0, 0, 0})
        w.Write(CByte(&HE3)) : w.Write(CUShort(8)) : w.Write(New Byte() {7, 5}) : w.Write(Collation) : w.Write(CByte(0))
        WriteDone(w, &HFD, 0, 0)
        Return ms.ToArray()
    End Function

    Private Function ExecuteRpc(message As Byte()) As Byte()
        Dim r As New BinaryReader(New MemoryStream(message))
        ' Every RPC is run as sp_executesql without checking the procedure id, unlike SQL Server,
        ' which runs the procedure that the request names.
        r.ReadBytes(BitConverter.ToInt32(message, 0) + 6) ' ALL_HEADERS, 0xFFFF, proc id (sp_executesql), option flags
        Dim sql As String = Nothing
        Dim parameters As New List(Of SqliteParameter)
        While r.BaseStream.Position < message.Length
            Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte() ' status
            Dim value As Object = DBNull.Value
            If r.ReadByte() = &H26 Then ' INTN
                r.ReadByte()
                If r.ReadByte() = 4 Then value = r.ReadInt32()
            Else ' NVARCHAR: max length and collation, then the value
                r.ReadBytes(7)
                Dim length = r.ReadUInt16()
                If length <> &HFFFF Then value = Encoding.Unicode.GetString(r.ReadBytes(length))
            End If
            If sql Is Nothing Then
                sql = value
            ElseIf name <> "" Then
                parameters.Add(New SqliteParameter(name, value))
            End If
        End While
        Return Execute(sql, parameters, &HFE)
    End Function

    Private Function Execute(sql As String, parameters As List(Of SqliteParameter), doneToken As Byte) As Byte()
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        SyncLock db
            Try
                Using command As New SqliteCommand(sql, db)
                    command.Parameters.AddRange(parameters.ToArray())
                    Using r = command.ExecuteReader()
                        Dim count As Long = 0
                        If r.FieldCount > 0 Then
                            WriteColumns(w, r)
                            While r.Read()
                                WriteRow(w, r)
                                count += 1
                            End While
                        Else
                            count = r.RecordsAffected
                        End If
                        WriteDone(w, doneToken, &H10, count)
                    End Using
                End Using
            Catch ex As SqliteException
                WriteError(w, ex.Message)
                WriteDone(w, doneToken, 2, 0)
            End Try
        End SyncLock
        Return ms.ToArray()
    End Function

    Private Shared Function IsInteger(r As SqliteDataReader, column As Integer) As Boolean
        Return r.GetDataTypeName(column).ToUpperInvariant().Contains("INT")
    End Function

    Private Shared Sub WriteColumns(w As BinaryWriter, r As SqliteDataReader)
        w.Write(CByte(&H81)) : w.Write(CUShort(r.FieldCount))
        For i = 0 To r.FieldCount - 1
            w.Write(0UI) : w.Write(CUShort(9)) ' user type; nullable, updatable
            ' Only columns whose SQLite type name contains INT go out as a 4-byte int, and every
            ' other column is sent as nvarchar(8000) text, whereas SQL Server reports each
            ' column's own type.
            If IsInteger(r, i) Then
                w.Write(New Byte() {&H26, 4})
            Else
                w.Write(CByte(&HE7)) : w.Write(CUShort(8000)) : w.Write(Collation)
            End If
            WriteBVarchar(w, r.GetName(i))
        Next
    End Sub

    Private Shared Sub WriteRow(w As BinaryWriter, r As SqliteDataReader)
        w.Write(CByte(&HD1))
        For i = 0 To r.FieldCount - 1
            If IsInteger(r, i) Then
                If r.IsDBNull(i) Then
                    w.Write(CByte(0))
                Else
                    w.Write(CByte(4)) : w.Write(Convert.ToInt32(r.GetValue(i)))
                End If
            ElseIf r.IsDBNull(i) Then
                w.Write(&HFFFFUS)
            Else
                Dim text = Encoding.Unicode.GetBytes(Convert.ToString(r.GetValue(i)))
                w.Write(CUShort(text.Length)) : w.Write(text)
            End If
        Next
    End Sub

    Private Shared Sub WriteError(w As BinaryWriter, message As String)
        Dim ms As New MemoryStream, e As New BinaryWriter(ms)
        ' Every failure is reported as error 50000 with class 16, whereas SQL Server sends the
        ' actual error's own number and severity.
        e.Write(50000) : e.Write(CByte(1)) : e.Write(CByte(16)) ' number, state, class
        e.Write(CUShort(message.Length)) : e.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarchar(e, "SQLite") : WriteBVarchar(e, "") : e.Write(0)
        w.Write(CByte(&HAA)) : w.Write(CUShort(ms.Length)) : w.Write(ms.ToArray())
    End Sub

    Private Shared Sub WriteDone(w As BinaryWriter, token As Byte, status As UShort, count As Long)
        w.Write(token) : w.Write(status) : w.Write(CUShort(0)) : w.Write(count)
    End Sub

    Private Shared Sub WriteBVarchar(w As BinaryWriter, text As String)
        w.Write(CByte(text.Length)) : w.Write(Encoding.Unicode.GetBytes(text))
    End Sub
End Class
