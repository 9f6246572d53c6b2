Partial Module Socket1Thread
    Public UdpS1 As Net.Sockets.UdpClient
    Public locatSave As Boolean

    ''' <summary>
    ''' One flag per machine number, set on each F1 heartbeat in UdpS1_Event: True when the
    ''' heartbeat's protocol byte is 2 or more.
    ''' </summary>
    Dim NewVer(32767) As Boolean
    ''' <summary>
    ''' Sends through the terminal socket UdpS1; a failed send is only logged with its stack trace,
    ''' so callers never see an exception.
    ''' </summary>
    Public Sub UdpSend(ByVal SendBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)
        Try
            UdpS1.Send(SendBytes, SendBytes.Length, Ip, Port)

        Catch ex As Exception
            WriteLog("发送数据到机器", ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    Dim receiveThread As Threading.Thread       '定义接收线程
    ''' <summary>
    ''' Closes the old socket before starting a new thread, so the old thread's blocking Receive
    ''' fails and that thread ends. On Error Resume Next skips any error from Close or Abort, and
    ''' the new thread still starts.
    ''' </summary>
    Public Sub Udp_ReceiveTh1(ByVal Port As Integer)
        On Error Resume Next
        If UdpS1 IsNot Nothing Then
            UdpS1.Close()
            Application.DoEvents()
        End If
        If receiveThread IsNot Nothing Then receiveThread.Abort()

        ' The port travels as the first item of an object array, which UdpReceive reads back as
        ' netda(0).
        receiveThread = New Threading.Thread(AddressOf UdpReceive)
        receiveThread.Start(New Object() {Port})
    End Sub
    Public Delegate Sub udp_Receive(ByVal receiveBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)
    Public Sub UdpReceive(netda)
        Threading.Thread.CurrentThread.Name = "机器数据传输线程"
        Threading.Thread.CurrentThread.IsBackground = True
        Try
            Dim nPort As Integer = netda(0)
            UdpS1 = New Net.Sockets.UdpClient(New Net.IPEndPoint(System.Net.IPAddress.Any, nPort))
            ' SIO_UDP_CONNRESET exists only on Windows.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then UdpS1.Client.IOControl(-1744830452, New Byte() {0}, New Byte() {})
            ' The starting address is only a placeholder: each Receive overwrites it with the
            ' sender's address and port.
            Dim RemoteIpEndPoint As New Net.IPEndPoint(System.Net.IPAddress.Parse("255.255.255.255"), nPort)
            While True
                Dim receiveBytes As Byte() = UdpS1.Receive(RemoteIpEndPoint)

                Dim udp As New udp_Receive(AddressOf UdpS1_Event)
                ' The sender is read into a string and an integer before the next Receive, so each
                ' frame keeps its own sender. Handlers run on pool threads and may overlap, which
                ' is why shared lists such as KQNoteList are locked.
                udp.BeginInvoke(receiveBytes, RemoteIpEndPoint.Address.ToString, RemoteIpEndPoint.Port, Nothing, Nothing)
            End While
            UdpS1.Close()
        Catch ex As Exception
            ' A socket closed on purpose (restart, exit) has no Client left, and is not logged.
            If UdpS1 Is Nothing OrElse Not IsNothing(UdpS1.Client) Then WriteLog("接收机器数据线程", ex.Message)
        End Try
    End Sub
End Module
