' Stand-in for the communications server's SQL Server rtc databases: one client session. Speaks the
' part of TDS 7.4 that Mono's SqlClient uses (PRELOGIN without encryption, LOGIN7, SQL batches, RPC
' sp_executesql, transaction-manager requests, attention) and runs each statement on PostgreSQL.
Public Class TdsSession

    ''' <summary>
    ''' Every reply is cut into packets of this fixed size, and the LOGIN7 below reports it as both
    ''' old and new size. SQL Server instead agrees the size the client asked for in LOGIN7.
    ''' </summary>
    Private Const PACKET_SIZE As Integer = 4096
    Private Const DONE_MORE As UShort = &H1, DONE_ERROR As UShort = &H2, DONE_COUNT As UShort = &H10, DONE_ATTN As UShort = &H20
    Private Const TOKEN_DONE As Byte = &HFD, TOKEN_DONEPROC As Byte = &HFE, TOKEN_DONEINPROC As Byte = &HFF
    Private Const TYPE_INTN As Byte = &H26, TYPE_BITN As Byte = &H68, TYPE_FLTN As Byte = &H6D
    Private Const TYPE_NVARCHAR As Byte = &HE7, TYPE_VARBINARY As Byte = &HA5
    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly pg As NpgsqlConnection
    Private transaction As NpgsqlTransaction = Nothing
    Private transactionCount As Long = 0
    Private output As New MemoryStream()
    Private writer As New BinaryWriter(output, Encoding.Unicode)

    Public Sub New(ByVal tcpClient As TcpClient, ByVal connectionString As String)
        client = tcpClient
        stream = tcpClient.GetStream()
        pg = New NpgsqlConnection(connectionString)
    End Sub

    Public Sub Run()
        Try
            pg.Open()
            Dim packetType As Byte
            Dim message() As Byte = ReadMessage(packetType)
            Do While message IsNot Nothing
                Select Case packetType
                    Case &H12 : PreLogin()
                    Case &H10, &H11 : Login()
                    Case &H1 : Batch(message)
                    Case &H3 : Rpc(message)
                    Case &HE : TransactionManager(message)
                    Case &H6 : Done(TOKEN_DONE, DONE_ATTN, 0) : Send()
                End Select
                message = ReadMessage(packetType)
            Loop
        Catch ex As Exception
            Console.Error.WriteLine("TDS session ended: " & ex.Message)
        Finally
            pg.Dispose()
            client.Close()
        End Try
    End Sub

#Region "Packets"

    ''' <summary>
    ''' Reads packets up to the one marked end-of-message and returns their data joined; Nothing
    ''' when the client has closed the connection.
    ''' </summary>
    Private Function ReadMessage(ByRef packetType As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFully(header) Then Return Nothing
            packetType = header(0)
            Dim data((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadFully(data) Then Return Nothing
            message.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadFully(ByVal buffer() As Byte) As Boolean
        Dim offset As Integer = 0
        Do While offset < buffer.Length
            Dim count As Integer = stream.Read(buffer, offset, buffer.Length - offset)
            If count = 0 Then Return False
            offset += count
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Sends the tokens written so far as a tabular result, split into packets.
    ''' </summary>
    Private Sub Send()
        Dim data() As Byte = output.ToArray()
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim count As Integer = Math.Min(PACKET_SIZE - 8, data.Length - offset)
            Dim last As Boolean = offset + count >= data.Length
            Dim packet(count + 7) As Byte
            packet(0) = 4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((count + 8) >> 8)
            packet(3) = CByte((count + 8) And &HFF)
            packet(6) = packetId
            Array.Copy(data, offset, packet, 8, count)
            stream.Write(packet, 0, packet.Length)
            offset += count
            packetId = CByte((packetId + 1) Mod 256)
            If last Then Exit Do
        Loop
        output = New MemoryStream()
        writer = New BinaryWriter(output, Encoding.Unicode)
    End Sub

#End Region

#Region "Login"

    ''' <summary>
    ''' Answers with version 15.0, no encryption, instance accepted, no MARS.
    ''' </summary>
    Private Sub PreLogin()
        Dim options()() As Byte = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            writer.Write(CByte(i))
            writer.Write(CByte(offset >> 8)) : writer.Write(CByte(offset And &HFF))
            writer.Write(CByte(0)) : writer.Write(CByte(options(i).Length))
            offset += options(i).Length
        Next
        writer.Write(CByte(&HFF))
        For Each value() As Byte In options
            writer.Write(value)
        Next
        Send()
    End Sub

    ''' <summary>
    ''' Signing in is not rebuilt: any LOGIN7, with or without its security token, is accepted.
    ''' </summary>
    Private Sub Login()
        ' The database is always reported as rtc, whatever the LOGIN7 named. The session stays on
        ' the PostgreSQL database its port was mapped to, whereas SQL Server would switch to the
        ' requested database.
        EnvChange(1, BVarChar("rtc"), BVarChar(""))
        EnvChange(7, BVarByte(Collation), BVarByte({}))
        writer.Write(CByte(&HAD))
        Dim programName As String = "TDS stand-in"
        writer.Write(CUShort(1 + 4 + 1 + programName.Length * 2 + 4))
        writer.Write(CByte(1))
        writer.Write(New Byte() {&H74, 0, 0, 4})
        writer.Write(BVarChar(programName))
        writer.Write(New Byte() {15, 0, 7, &HD0})
        EnvChange(4, BVarChar(CStr(PACKET_SIZE)), BVarChar(CStr(PACKET_SIZE)))
        Done(TOKEN_DONE, 0, 0)
        Send()
    End Sub

#End Region

#Region "Requests"

    Private Shared Function SkipHeaders(ByVal message() As Byte) As BinaryReader
        Dim reader As New BinaryReader(New MemoryStream(message), Encoding.Unicode)
        reader.BaseStream.Position = reader.ReadUInt32()
        Return reader
    End Function

    Private Sub Batch(ByVal message() As Byte)
        Dim reader As BinaryReader = SkipHeaders(message)
        Dim sql As String = Encoding.Unicode.GetString(reader.ReadBytes(CInt(message.Length - reader.BaseStream.Position)))
        Execute(sql, New List(Of NpgsqlParameter), False)
    End Sub

    ''' <summary>
    ''' sp_executesql (by id 10 or by name): the statement, its parameter declarations, then the
    ''' parameter values, which go on to PostgreSQL as named parameters.
    ''' </summary>
    Private Sub Rpc(ByVal message() As Byte)
        Dim reader As BinaryReader = SkipHeaders(message)
        Dim nameLength As UShort = reader.ReadUInt16()
        If nameLength = &HFFFF Then reader.ReadUInt16() Else reader.ReadBytes(nameLength * 2)
        reader.ReadUInt16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        Do While reader.BaseStream.Position < message.Length
            Dim name As String = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte() * 2))
            reader.ReadByte()
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(reader)))
        Loop
        Dim parameters As New List(Of NpgsqlParameter)
        For i As Integer = 2 To values.Count - 1
            parameters.Add(New NpgsqlParameter(values(i).Key.TrimStart("@"c), If(values(i).Value, DBNull.Value)))
        Next
        Execute(CStr(values(0).Value), parameters, True)
    End Sub

    ''' <summary>
    ''' Reads one TYPE_INFO and its value: the integer, bit, float, character and binary types.
    ''' </summary>
    Private Shared Function ReadValue(ByVal reader As BinaryReader) As Object
        Dim type As Byte = reader.ReadByte()
        Select Case type
            Case TYPE_INTN, TYPE_BITN, TYPE_FLTN
                reader.ReadByte()
                Dim data() As Byte = reader.ReadBytes(reader.ReadByte())
                If data.Length = 0 Then Return Nothing
                If type = TYPE_BITN Then Return data(0) <> 0
                If type = TYPE_FLTN Then Return If(data.Length = 4, CDbl(BitConverter.ToSingle(data, 0)), BitConverter.ToDouble(data, 0))
                Select Case data.Length
                    Case 1 : Return CInt(data(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(data, 0))
                    Case 4 : Return BitConverter.ToInt32(data, 0)
                    Case Else : Return BitConverter.ToInt64(data, 0)
                End Select
            Case TYPE_NVARCHAR, &HEF, &HA7, &HAF, TYPE_VARBINARY, &HAD
                Dim maxLength As UShort = reader.ReadUInt16()
                If type <> TYPE_VARBINARY AndAlso type <> &HAD Then reader.ReadBytes(5)
                Dim data() As Byte
                If maxLength = &HFFFF Then
                    data = ReadPartiallyLengthPrefixed(reader)
                Else
                    Dim length As UShort = reader.ReadUInt16()
                    data = If(length = &HFFFF, Nothing, reader.ReadBytes(length))
                End If
                If data Is Nothing Then Return Nothing
                If type = TYPE_NVARCHAR OrElse type = &HEF Then Return Encoding.Unicode.GetString(data)
                If type = &HA7 OrElse type = &HAF Then Return Encoding.Latin1.GetString(data)
                Return data
            Case Else
                ' Parameters of any other type, such as datetime, decimal or uniqueidentifier, end
                ' the request with this exception, while SQL Server accepts them.
                Throw New NotSupportedException("TDS parameter type 0x" & type.ToString("X2"))
        End Select
    End Function

    Private Shared Function ReadPartiallyLengthPrefixed(ByVal reader As BinaryReader) As Byte()
        If reader.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim data As New MemoryStream()
        Dim chunk As UInteger = reader.ReadUInt32()
        Do While chunk > 0
            data.Write(reader.ReadBytes(CInt(chunk)), 0, CInt(chunk))
            chunk = reader.ReadUInt32()
        Loop
        Return data.ToArray()
    End Function

    ''' <summary>
    ''' Begin, commit and rollback of the session's one PostgreSQL transaction, each answered with
    ''' the transaction ENVCHANGE that SqlTransaction waits for.
    ''' </summary>
    Private Sub TransactionManager(ByVal message() As Byte)
        Dim reader As BinaryReader = SkipHeaders(message)
        Dim descriptor() As Byte = BitConverter.GetBytes(transactionCount)
        ' Only begin (5), commit (7) and rollback (8) act on the PostgreSQL transaction. Any other
        ' transaction-manager request still gets a plain DONE with no effect, where SQL Server
        ' would carry it out.
        Select Case reader.ReadUInt16()
            Case 5
                transaction = pg.BeginTransaction()
                transactionCount += 1
                EnvChange(8, BVarByte(BitConverter.GetBytes(transactionCount)), BVarByte({}))
            Case 7
                transaction.Commit()
                transaction = Nothing
                EnvChange(9, BVarByte({}), BVarByte(descriptor))
            Case 8
                transaction.Rollback()
                transaction = Nothing
                EnvChange(10, BVarByte({}), BVarByte(descriptor))
        End Select
        Done(TOKEN_DONE, 0, 0)
        Send()
    End Sub

#End Region

#Region "Statements"

    ''' <summary>
    ''' The T-SQL forms the project sends that PostgreSQL spells otherwise: EXEC/EXECUTE of a
    ''' procedure, getutcdate() and the dbo. schema prefix. sysobjects is a view in each database.
    ''' </summary>
    Public Shared Function Rewrite(ByVal sql As String) As String
        Dim statement As String = sql.Trim()
        Dim exec As Match = Regex.Match(statement, "^exec(?:ute)?\s+(?:dbo\.)?(\w+)\s*(.*?)\s*;?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If exec.Success Then statement = "CALL " & exec.Groups(1).Value & "(" & exec.Groups(2).Value & ")"
        statement = Regex.Replace(statement, "getutcdate\s*\(\s*\)", "(now() at time zone 'utc')", RegexOptions.IgnoreCase)
        Return Regex.Replace(statement, "\bdbo\.", "", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Runs the statement and writes each result set (COLMETADATA, ROWs, DONE with its count), or
    ''' the count of a statement without one; a database error becomes an ERROR token.
    ''' </summary>
    Private Sub Execute(ByVal sql As String, ByVal parameters As List(Of NpgsqlParameter), ByVal isRpc As Boolean)
        Dim doneToken As Byte = If(isRpc, TOKEN_DONEINPROC, TOKEN_DONE)
        Try
            Using command As New NpgsqlCommand(Rewrite(sql), pg, transaction)
                command.Parameters.AddRange(parameters.ToArray())
                Using reader As NpgsqlDataReader = command.ExecuteReader()
                    Dim more As Boolean = True
                    Dim hadResults As Boolean = False
                    Do While more
                        If reader.FieldCount > 0 Then
                            hadResults = True
                            Dim rows As Integer = WriteResultSet(reader)
                            more = reader.NextResult()
                            Done(doneToken, If(more Or isRpc, DONE_COUNT Or DONE_MORE, DONE_COUNT), rows)
                        Else
                            more = reader.NextResult()
                        End If
                    Loop
                    If Not hadResults Then Done(doneToken, If(isRpc, DONE_COUNT Or DONE_MORE, DONE_COUNT), Math.Max(reader.RecordsAffected, 0))
                End Using
            End Using
            If isRpc Then
                writer.Write(CByte(&H79)) : writer.Write(0)
                Done(TOKEN_DONEPROC, 0, 0)
            End If
        Catch ex As NpgsqlException
            output.SetLength(0)
            WriteError(ex.Message)
            Done(If(isRpc, TOKEN_DONEPROC, TOKEN_DONE), DONE_ERROR, 0)
        End Try
        Send()
    End Sub

    Private Function WriteResultSet(ByVal reader As NpgsqlDataReader) As Integer
        Dim types(reader.FieldCount - 1) As Type
        writer.Write(CByte(&H81))
        writer.Write(CUShort(reader.FieldCount))
        For i As Integer = 0 To reader.FieldCount - 1
            types(i) = reader.GetFieldType(i)
            writer.Write(0UI)
            writer.Write(CUShort(1))
            If types(i) Is GetType(Integer) OrElse types(i) Is GetType(Short) Then
                writer.Write(TYPE_INTN) : writer.Write(CByte(4))
            ElseIf types(i) Is GetType(Long) Then
                writer.Write(TYPE_INTN) : writer.Write(CByte(8))
            ElseIf types(i) Is GetType(Boolean) Then
                writer.Write(TYPE_BITN) : writer.Write(CByte(1))
            ElseIf types(i) Is GetType(Byte()) Then
                writer.Write(TYPE_VARBINARY) : writer.Write(CUShort(8000))
            Else
                writer.Write(TYPE_NVARCHAR) : writer.Write(CUShort(8000)) : writer.Write(Collation)
            End If
            writer.Write(BVarChar(reader.GetName(i)))
        Next
        Dim rows As Integer = 0
        Do While reader.Read()
            rows += 1
            writer.Write(CByte(&HD1))
            For i As Integer = 0 To reader.FieldCount - 1
                Dim isNull As Boolean = reader.IsDBNull(i)
                If types(i) Is GetType(Integer) OrElse types(i) Is GetType(Short) Then
                    If isNull Then writer.Write(CByte(0)) Else writer.Write(CByte(4)) : writer.Write(Convert.ToInt32(reader.GetValue(i)))
                ElseIf types(i) Is GetType(Long) Then
                    If isNull Then writer.Write(CByte(0)) Else writer.Write(CByte(8)) : writer.Write(reader.GetInt64(i))
                ElseIf types(i) Is GetType(Boolean) Then
                    If isNull Then writer.Write(CByte(0)) Else writer.Write(CByte(1)) : writer.Write(reader.GetBoolean(i))
                Else
                    Dim data() As Byte = Nothing
                    If Not isNull Then data = If(types(i) Is GetType(Byte()), CType(reader.GetValue(i), Byte()), Encoding.Unicode.GetBytes(Convert.ToString(reader.GetValue(i), Globalization.CultureInfo.InvariantCulture)))
                    If data Is Nothing Then writer.Write(UShort.MaxValue) Else writer.Write(CUShort(data.Length)) : writer.Write(data)
                End If
            Next
        Loop
        Return rows
    End Function

#End Region

#Region "Tokens"

    Private Shared Function BVarChar(ByVal text As String) As Byte()
        Dim data() As Byte = Encoding.Unicode.GetBytes(text)
        Dim result(data.Length) As Byte
        result(0) = CByte(text.Length)
        data.CopyTo(result, 1)
        Return result
    End Function

    Private Shared Function BVarByte(ByVal data() As Byte) As Byte()
        Dim result(data.Length) As Byte
        result(0) = CByte(data.Length)
        data.CopyTo(result, 1)
        Return result
    End Function

    Private Sub EnvChange(ByVal type As Byte, ByVal newValue() As Byte, ByVal oldValue() As Byte)
        writer.Write(CByte(&HE3))
        writer.Write(CUShort(1 + newValue.Length + oldValue.Length))
        writer.Write(type)
        writer.Write(newValue)
        writer.Write(oldValue)
    End Sub

    Private Sub Done(ByVal token As Byte, ByVal status As UShort, ByVal rowCount As Long)
        writer.Write(token)
        writer.Write(status)
        writer.Write(CUShort(0))
        writer.Write(rowCount)
    End Sub

    ''' <summary>
    ''' Error 50000, class 16, so that the client raises SqlException with the database's message.
    ''' </summary>
    Private Sub WriteError(ByVal message As String)
        Dim server() As Byte = BVarChar("localhost")
        writer.Write(CByte(&HAA))
        writer.Write(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + server.Length + 1 + 4))
        writer.Write(50000)
        writer.Write(CByte(1))
        writer.Write(CByte(16))
        writer.Write(CUShort(message.Length))
        writer.Write(Encoding.Unicode.GetBytes(message))
        writer.Write(server)
        writer.Write(CByte(0))
        writer.Write(1)
    End Sub

#End Region

End Class
