''' <summary>
''' A stand-in for SQL Server, for this library's tests and example only; it is no SQL Server. It
''' listens on 127.0.0.1 and speaks just enough of the TDS protocol for System.Data.SqlClient to log
''' in without encryption, send SQL batches and sp_executesql calls with int and nvarchar
''' parameters, and read integer and string columns back. Each statement runs for real on an
''' in-memory SQLite database created from src/Lookups.sql, which all connections share; a statement
''' that SQLite rejects comes back as a SQL Server error.
''' </summary>
Public Class TdsServer
    Implements IDisposable

    Private Const PreLoginPacket As Byte = &H12
    Private Const LoginPacket As Byte = &H10
    Private Const BatchPacket As Byte = 1
    Private Const RpcPacket As Byte = 3
    Private Const ReplyPacket As Byte = 4
    Private Const ExecuteSqlProcID As UShort = 10
    Private Const DoneMore As UShort = 1
    Private Const DoneError As UShort = 2
    Private Const DoneCount As UShort = &H10
    Private Const SelectCommand As UShort = &HC1
    Private Const ServerName As String = "IxneZa SQL Server stand-in"
    ''' <summary>
    ''' SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, case-insensitive, sort id 52.
    ''' </summary>
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}

    Private ReadOnly listener As TcpListener
    Private ReadOnly database As SqliteConnection

    ''' <summary>
    ''' Port 0 takes any free port; Port tells which one was taken.
    ''' </summary>
    Public Sub New(ByVal port As Integer)
        database = New SqliteConnection("Data Source=:memory:")
        database.Open()
        Using cmd As SqliteCommand = database.CreateCommand()
            cmd.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Lookups.sql"))
            cmd.ExecuteNonQuery()
        End Using
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim accepting As New Thread(AddressOf Accept) With {.IsBackground = True}
        accepting.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
        SyncLock database
            database.Dispose()
        End SyncLock
    End Sub

    Private Sub Accept()
        Try
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                Dim serving As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                serving.Start()
            Loop
        Catch ex As SocketException
            ' The listener was stopped.
        End Try
    End Sub

    ''' <summary>
    ''' Answers each message of one connection until the client closes it.
    ''' </summary>
    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Try
                Dim stream As NetworkStream = client.GetStream()
                Dim type As Byte
                Dim message As Byte() = ReadMessage(stream, type)
                Do While message IsNot Nothing
                    Dim reply As New BinaryWriter(New MemoryStream())
                    Try
                        Select Case type
                            Case PreLoginPacket
                                ' VERSION at offset 11 and ENCRYPTION at offset 17, then the
                                ' terminator, version 16.0 and encryption 2: not supported.
                                reply.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                            Case LoginPacket
                                WriteLoginAck(reply)
                            Case BatchPacket
                                Dim headers As Integer = BitConverter.ToInt32(message, 0)
                                Execute(reply, Encoding.Unicode.GetString(message, headers, message.Length - headers), New List(Of SqliteParameter))
                            Case RpcPacket
                                ExecuteSql(reply, New BinaryReader(New MemoryStream(message)))
                            Case Else
                                Throw New NotSupportedException("TDS packet type " & type & " is not served")
                        End Select
                    Catch ex As Exception When TypeOf ex Is SqliteException OrElse TypeOf ex Is NotSupportedException
                        reply = New BinaryWriter(New MemoryStream())
                        WriteError(reply, ex.Message)
                        WriteDone(reply, DoneError, 0, 0)
                    End Try
                    SendMessage(stream, CType(reply.BaseStream, MemoryStream).ToArray())
                    message = ReadMessage(stream, type)
                Loop
            Catch ex As IOException
                ' The client went away.
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads the packets of one message and returns their joined data, or Nothing when the client
    ''' has closed the connection.
    ''' </summary>
    Private Shared Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            Try
                stream.ReadExactly(header)
            Catch ex As EndOfStreamException
                Return Nothing
            End Try
            type = header(0)
            Dim data((CInt(header(2)) << 8 Or header(3)) - 9) As Byte
            stream.ReadExactly(data)
            message.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    ''' <summary>
    ''' Sends a reply as tabular-result packets of at most 4096 bytes, the last one marked as the
    ''' end of the message.
    ''' </summary>
    Private Shared Sub SendMessage(ByVal stream As Stream, ByVal data As Byte())
        Dim offset As Integer = 0
        Dim packetID As Integer = 1
        Do
            Dim size As Integer = Math.Min(4088, data.Length - offset)
            Dim last As Boolean = offset + size = data.Length
            stream.Write(New Byte() {ReplyPacket, If(last, 1, 0), (size + 8) >> 8, (size + 8) And &HFF, 0, 0, packetID Mod 256, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetID += 1
        Loop Until offset = data.Length
    End Sub

    ''' <summary>
    ''' The collation change, the login acknowledgement for TDS 7.4, and DONE.
    ''' </summary>
    Private Shared Sub WriteLoginAck(ByVal reply As BinaryWriter)
        reply.Write(New Byte() {&HE3, 8, 0, 7, 5})
        reply.Write(Collation)
        reply.Write(CByte(0))
        reply.Write(CByte(&HAD))
        reply.Write(CUShort(10 + 2 * ServerName.Length))
        reply.Write(New Byte() {1, &H74, 0, 0, 4})
        WriteBVarChar(reply, ServerName)
        reply.Write(New Byte() {16, 0, 0, 0})
        WriteDone(reply, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Runs an sp_executesql call: the statement, the parameter declarations (not needed by SQLite)
    ''' and then the named parameters.
    ''' </summary>
    Private Sub ExecuteSql(ByVal reply As BinaryWriter, ByVal request As BinaryReader)
        request.ReadBytes(request.ReadInt32() - 4)
        If request.ReadUInt16() <> UShort.MaxValue OrElse request.ReadUInt16() <> ExecuteSqlProcID Then
            Throw New NotSupportedException("Only sp_executesql is served")
        End If
        request.ReadUInt16()
        Dim sql As String = Nothing
        Dim parameters As New List(Of SqliteParameter)
        Dim index As Integer = 0
        Do While request.BaseStream.Position < request.BaseStream.Length
            Dim name As String = Encoding.Unicode.GetString(request.ReadBytes(2 * request.ReadByte()))
            request.ReadByte()
            Dim value As Object = ReadValue(request)
            If index = 0 Then
                sql = value
            ElseIf index > 1 Then
                parameters.Add(New SqliteParameter(name, If(value, DBNull.Value)))
            End If
            index += 1
        Loop
        Execute(reply, sql, parameters)
    End Sub

    ''' <summary>
    ''' Reads one parameter's type and value: an int of any size, or an nvarchar or nchar. Nothing
    ''' stands for NULL.
    ''' </summary>
    Private Shared Function ReadValue(ByVal request As BinaryReader) As Object
        Dim type As Byte = request.ReadByte()
        Select Case type
            Case &H26
                request.ReadByte()
                Select Case request.ReadByte()
                    Case 0
                        Return Nothing
                    Case 1
                        Return request.ReadByte()
                    Case 2
                        Return request.ReadInt16()
                    Case 4
                        Return request.ReadInt32()
                    Case Else
                        Return request.ReadInt64()
                End Select
            Case &HE7, &HEF
                Dim maxLength As UShort = request.ReadUInt16()
                request.ReadBytes(5)
                Dim length As UShort = request.ReadUInt16()
                If maxLength = UShort.MaxValue Then
                    Throw New NotSupportedException("nvarchar(max) parameters are not served")
                ElseIf length = UShort.MaxValue Then
                    Return Nothing
                End If
                Return Encoding.Unicode.GetString(request.ReadBytes(length))
            Case Else
                Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not served")
        End Select
    End Function

    ''' <summary>
    ''' Runs the statements on SQLite: each one with columns sends its rows, and the last DONE
    ''' carries the count of rows that the other statements changed.
    ''' </summary>
    Private Sub Execute(ByVal reply As BinaryWriter, ByVal sql As String, ByVal parameters As List(Of SqliteParameter))
        SyncLock database
            Using cmd As SqliteCommand = database.CreateCommand()
                cmd.CommandText = sql
                cmd.Parameters.AddRange(parameters)
                Using result As SqliteDataReader = cmd.ExecuteReader()
                    Do
                        If result.FieldCount > 0 Then
                            WriteRows(reply, result)
                        End If
                    Loop While result.NextResult()
                    If result.RecordsAffected >= 0 Then
                        WriteDone(reply, DoneCount, 0, result.RecordsAffected)
                    Else
                        WriteDone(reply, 0, 0, 0)
                    End If
                End Using
            End Using
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends one result set. A column whose values are all whole numbers or NULL goes out as bigint,
    ''' any other as nvarchar.
    ''' </summary>
    Private Shared Sub WriteRows(ByVal reply As BinaryWriter, ByVal result As SqliteDataReader)
        Dim rows As New List(Of Object())
        Do While result.Read()
            Dim values(result.FieldCount - 1) As Object
            result.GetValues(values)
            rows.Add(values)
        Loop
        Dim isInteger(result.FieldCount - 1) As Boolean
        reply.Write(CByte(&H81))
        reply.Write(CUShort(result.FieldCount))
        For column As Integer = 0 To result.FieldCount - 1
            isInteger(column) = True
            For Each row As Object() In rows
                isInteger(column) = isInteger(column) AndAlso (TypeOf row(column) Is Long OrElse IsDBNull(row(column)))
            Next
            reply.Write(0)
            reply.Write(CUShort(1))
            If isInteger(column) Then
                reply.Write(New Byte() {&H26, 8})
            Else
                reply.Write(New Byte() {&HE7, &H40, &H1F})
                reply.Write(Collation)
            End If
            WriteBVarChar(reply, result.GetName(column))
        Next
        For Each row As Object() In rows
            reply.Write(CByte(&HD1))
            For column As Integer = 0 To row.Length - 1
                If isInteger(column) AndAlso IsDBNull(row(column)) Then
                    reply.Write(CByte(0))
                ElseIf isInteger(column) Then
                    reply.Write(CByte(8))
                    reply.Write(CLng(row(column)))
                ElseIf IsDBNull(row(column)) Then
                    reply.Write(UShort.MaxValue)
                Else
                    Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(row(column), Globalization.CultureInfo.InvariantCulture))
                    reply.Write(CUShort(text.Length))
                    reply.Write(text)
                End If
            Next
        Next
        WriteDone(reply, DoneMore Or DoneCount, SelectCommand, rows.Count)
    End Sub

    Private Shared Sub WriteError(ByVal reply As BinaryWriter, ByVal message As String)
        reply.Write(CByte(&HAA))
        reply.Write(CUShort(14 + 2 * message.Length + 2 * ServerName.Length))
        reply.Write(50000)
        reply.Write(CByte(1))
        reply.Write(CByte(16))
        reply.Write(CUShort(message.Length))
        reply.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarChar(reply, ServerName)
        WriteBVarChar(reply, "")
        reply.Write(1)
    End Sub

    Private Shared Sub WriteDone(ByVal reply As BinaryWriter, ByVal status As UShort, ByVal command As UShort, ByVal count As Long)
        reply.Write(CByte(&HFD))
        reply.Write(status)
        reply.Write(command)
        reply.Write(count)
    End Sub

    Private Shared Sub WriteBVarChar(ByVal reply As BinaryWriter, ByVal text As String)
        reply.Write(CByte(text.Length))
        reply.Write(Encoding.Unicode.GetBytes(text))
    End Sub
End Class
