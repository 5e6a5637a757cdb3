' Stand-in for the communications server's SQL Server rtc databases. Serves each named instance of
' the instances file on its own TCP port of 127.0.0.1, answers the SQL Server Browser on UDP 1434
' with those ports, and hands each session's SQL on to that instance's PostgreSQL database.
Module Program

    Private ReadOnly instancePorts As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' args(0): the instances file, one "name port database" a line; args(1): the PostgreSQL
    ''' connection string, without a database.
    ''' </summary>
    Sub Main(ByVal args As String())
        For Each line As String In File.ReadAllLines(args(0))
            Dim fields() As String = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If fields.Length < 3 OrElse fields(0).StartsWith("#") Then Continue For
            Dim connectionString As String = args(1) & ";Database=" & fields(2)
            Dim listener As New TcpListener(IPAddress.Loopback, CInt(fields(1)))
            listener.Start()
            instancePorts(fields(0)) = CInt(fields(1))
            Dim acceptThread As New Thread(Sub() AcceptLoop(listener, connectionString)) With {.IsBackground = True}
            acceptThread.Start()
        Next
        Console.WriteLine("TDS stand-in serving: " & String.Join(", ", instancePorts.Keys))
        BrowserLoop()
    End Sub

    Private Sub AcceptLoop(ByVal listener As TcpListener, ByVal connectionString As String)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim sessionThread As New Thread(Sub() Call New TdsSession(client, connectionString).Run()) With {.IsBackground = True}
            sessionThread.Start()
        Loop
    End Sub

    ''' <summary>
    ''' SQL Server Browser: a CLNT_UCAST_INST request (0x04, instance name) gets an SVR_RESP (0x05,
    ''' length, "ServerName;...;tcp;port;;"); an unknown instance gets no answer.
    ''' </summary>
    Private Sub BrowserLoop()
        Dim udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 1434))
        Do
            Dim remote As New IPEndPoint(IPAddress.Any, 0)
            Dim request() As Byte = udp.Receive(remote)
            If request.Length < 2 OrElse request(0) <> 4 Then Continue Do
            Dim name As String = Encoding.ASCII.GetString(request, 1, request.Length - 1).TrimEnd(ChrW(0))
            If Not instancePorts.ContainsKey(name) Then Continue Do
            Dim text() As Byte = Encoding.ASCII.GetBytes("ServerName;" & Dns.GetHostName() & ";InstanceName;" & name &
                                                        ";IsClustered;No;Version;15.0.2000.5;tcp;" & instancePorts(name) & ";;")
            Dim reply(text.Length + 2) As Byte
            reply(0) = 5
            BitConverter.GetBytes(CUShort(text.Length)).CopyTo(reply, 1)
            text.CopyTo(reply, 3)
            udp.Send(reply, reply.Length, remote)
        Loop
    End Sub

End Module
