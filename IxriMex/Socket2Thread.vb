Imports IxriMex.DataManage
Module Socket2Thread
    Public UdpS2 As Net.Sockets.UdpClient
    ''' <summary>
    ''' Holds one entry per relayed client command, keyed by MakeCmdId: the client's address, time
    ''' and Mid. UdpS1_Event looks up each F6 answer here, sends it to that client and removes the
    ''' entry.
    ''' </summary>
    Public ClientCmdIdList As New Collection
    Private ClientCmdId_Lock As New Object
    ''' <summary>
    ''' A cmd of Nothing removes the key, and anything else adds it. Errors, such as removing a key
    ''' that is absent, are swallowed. The lock is needed because client and terminal handlers run
    ''' at the same time on pool threads.
    ''' </summary>
    Public Sub UpClientCmdId(ByVal cmd_key, ByRef cmd)
        SyncLock ClientCmdId_Lock
            Try
                If cmd Is Nothing Then
                    ClientCmdIdList.Remove(cmd_key)
                Else
                    ' Appended at the end; a repeated key takes the newest sender's address.
                    If ClientCmdIdList.Contains(cmd_key) Then ClientCmdIdList.Remove(cmd_key)
                    ClientCmdIdList.Add(cmd, cmd_key)
                End If

            Catch ex As Exception

            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Same as UdpSend, but on the client socket, and it logs only the message.
    ''' </summary>
    Public Sub Udp2Send(ByVal SendBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)
        Try
            UdpS2.Send(SendBytes, SendBytes.Length, Ip, Port)
        Catch ex As Exception
            WriteLog("发送数据到客户端", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Handles two kinds of client frame, both marked FE FE at bytes 6 and 7. If byte 13 is not
    ''' &amp;H4A, the frame is a command relayed to its terminal. If byte 13 is &amp;H4A in a frame
    ''' of exactly 28 bytes, it is an address request: the server answers it itself and also passes
    ''' the client's address on to the terminal. Other frames are ignored.
    ''' </summary>
    Private Sub UdpS2_Event(ByVal receiveBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)


        Try


            If receiveBytes.Length >= 15 AndAlso receiveBytes(6) = &HFE AndAlso receiveBytes(7) = &HFE Then

                If receiveBytes(13) <> &H4A Then

                    ' Machine number from bytes 8 and 9, for example: byte 8 = &H11 gives (&H11 +
                    ' &HF0) Mod &H80 = 257 Mod 128 = 1, so the id is 256 + byte 9. The result
                    ' always falls in 0..32767.
                    Dim mcuId As UShort = ((receiveBytes(8) + &HF0) Mod &H80) * 256 + receiveBytes(9)

                    Dim mcu As IpAndPort = getMcuIpPort(mcuId)
                    ' Port 0 means the terminal's address is not known. The client gets an
                    ' InputReply with error 8 and no data, and nothing is forwarded.
                    If mcu.Port = 0 Then

                        Udp2Send(FRMcuCMD.InputReply(receiveBytes, New Byte() {}, 8), Ip, Port)
                        Exit Sub
                    Else
                        Dim client As New usAddrPacket
                        client.Ip = Ip
                        client.Port = Port
                        client.t = Now
                        client.Mid = 0
                        ' Registered before the send, so an answer that arrives quickly still
                        ' finds its entry. The key is built from the command and the terminal's
                        ' address, and UdpS1_Event builds the answer's key from the terminal's
                        ' address too.
                        UpClientCmdId(FRMcuCMD.MakeCmdId(receiveBytes, mcu.Ip, mcu.Port, False), client)
                        UdpSend(receiveBytes, mcu.Ip, mcu.Port)
                    End If
                    Exit Sub
                End If
            End If
            If receiveBytes.Length = 28 Then
                If receiveBytes(6) = &HFE And receiveBytes(7) = &HFE And receiveBytes(13) = &H4A Then

                    Dim mcuId As UShort = ((receiveBytes(8) + &HF0) Mod &H80) * 256 + receiveBytes(9)

                    Dim mcu As IpAndPort = getMcuIpPort(mcuId)
                    If mcu.Port = 0 Then

                        Udp2Send(FRMcuCMD.InputReply(receiveBytes, New Byte() {}, 8), Ip, Port)
                        Exit Sub
                    End If

                    Dim ipParts = Split(mcu.Ip, ".")
                    ' The reply echoes bytes 18 and 19, then the terminal's four IP octets, then
                    ' its port high byte first. For example, port 5000 gives Int(5000 / 256) = 19
                    ' and 5000 Mod 256 = 136.
                    Dim replyData As Byte() = {receiveBytes(18), receiveBytes(19), CByte(ipParts(0)), CByte(ipParts(1)), CByte(ipParts(2)), CByte(ipParts(3)), Int(mcu.Port / 256), mcu.Port Mod 256}
                    Udp2Send(FRMcuCMD.InputReply(receiveBytes, replyData, 0), Ip, Port)

                    ipParts = Split(Ip, ".")

                    ' The request is rewritten in place before it goes to the terminal: bytes 20
                    ' to 25 get the client's IP and port (high byte first), and byte 11 gets the
                    ' length 8.
                    receiveBytes(11) = 8   '长度改为 8 
                    receiveBytes(20) = CByte(ipParts(0))
                    receiveBytes(21) = CByte(ipParts(1))
                    receiveBytes(22) = CByte(ipParts(2))
                    receiveBytes(23) = CByte(ipParts(3))
                    receiveBytes(24) = Int(Port / 256)
                    receiveBytes(25) = (Port Mod 256)

                    ' Because bytes 11 and 20 to 25 changed, the CRC is recomputed, here from byte
                    ' 8 through the third-to-last byte, and stored low byte first.
                    Dim crc = FRMcuCMD.CRC16(receiveBytes, &H8, receiveBytes.Length - 3)
                    receiveBytes(receiveBytes.Length - 2) = crc Mod 256
                    receiveBytes(receiveBytes.Length - 1) = Int(crc / 256)
                    UdpSend(receiveBytes, mcu.Ip, mcu.Port)
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            WriteLog("客户端请求数据", ex.Message)
        End Try

    End Sub
    Dim receiveThread As Threading.Thread       '定义接收线程
    ''' <summary>
    ''' Same restart sequence as Udp_ReceiveTh1, on the client socket.
    ''' </summary>
    Public Sub Udp_ReceiveTh2(ByVal Port As Integer)
        On Error Resume Next
        If UdpS2 IsNot Nothing Then
            UdpS2.Close()
            Application.DoEvents()
        End If
        If receiveThread IsNot Nothing Then receiveThread.Abort()
        receiveThread = New Threading.Thread(AddressOf Udp2Receive)
        receiveThread.Start(New Object() {Port})
    End Sub
    Public Delegate Sub udp_Receive(ByVal receiveBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)
    Public Sub Udp2Receive(netda)
        Threading.Thread.CurrentThread.Name = "客户端数据传输线程"
        Threading.Thread.CurrentThread.IsBackground = True
        Try
            Dim nPort As Integer = netda(0)
            UdpS2 = New Net.Sockets.UdpClient(New Net.IPEndPoint(System.Net.IPAddress.Any, nPort))
            ' SIO_UDP_CONNRESET exists only on Windows.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then UdpS2.Client.IOControl(-1744830452, New Byte() {0}, New Byte() {})

            ' Overwritten by every Receive with the client's address; the handler reads it before
            ' the next datagram.
            Dim RemoteIpEndPoint As New Net.IPEndPoint(System.Net.IPAddress.Any, nPort)
            While True
                Dim receiveBytes As Byte() = UdpS2.Receive(RemoteIpEndPoint)
                Dim udp As New udp_Receive(AddressOf UdpS2_Event)
                udp.BeginInvoke(receiveBytes, RemoteIpEndPoint.Address.ToString, RemoteIpEndPoint.Port, Nothing, Nothing)

            End While
            UdpS2.Close()
        Catch ex As Exception
            If UdpS2 Is Nothing OrElse Not IsNothing(UdpS2.Client) Then
                WriteLog("接收客户端数据线程", ex.Message)
            End If
        End Try
    End Sub
End Module
