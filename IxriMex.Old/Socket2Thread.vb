Imports System.Threading
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module Socket2Thread
    Public UdpS2 As System.Net.Sockets.UdpClient
    ''' <summary>
    ''' Maps a forwarded command's id (FRMcuCMD.MakeCmdId of the command and the machine's address)
    ''' to {client Ip, client Port, time}. Given the answer and True, MakeCmdId yields the same id,
    ''' so the answer can find its client.
    ''' </summary>
    Public ClientCmdIdList As New Collection

    Public Sub Udp2Send(ByVal SendBytes As Byte(), ByVal Ip As String, ByVal Port As Integer)
        Try
            UdpS2.Send(SendBytes, SendBytes.Length, Ip, Port)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' VB's And evaluates every operand, so a datagram under 8 bytes throws at receiveBytes(6) or
    ''' (7) before the length test is reached. Like every failure here, the Catch drops it without a
    ''' reply.
    ''' </summary>
    Private Sub UdpS2_Event(ByVal receiveBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)
        Dim tMcuId As Integer, tNewIpPort As DataManage.IpAndPort
        Try
            If receiveBytes(6) = &HFE And receiveBytes(7) = &HFE And receiveBytes.Length >= 15 Then
                If receiveBytes(13) <> &H4A Then '客户端发命令
                    ' Worked example: bytes 8 and 9 of &H10 and 5 give (16+240) Mod 128 = 0, so
                    ' the id is 0*256+5 = 5. A byte 8 of &H11 would give 1*256+5 = 261.
                    tMcuId = (CShort(receiveBytes(8) + 240) Mod 128) * 256 + receiveBytes(9)
                    tNewIpPort = DataManage.getMcuIpPort(tMcuId)
                    ' A Port of 0 means no address is known for that machine, so the client gets
                    ' an InputReply carrying 8 and nothing is forwarded.
                    If tNewIpPort.Port = 0 Then
                        Udp2Send(FRMcuCMD.InputReply(receiveBytes, New Byte() {}, 8), Ip, Port)
                        Exit Sub
                    Else
                        UdpSend(receiveBytes, tNewIpPort.Ip, tNewIpPort.Port)
                        ' Packets are handled on several threads at once: one at a time changes the list.
                        SyncLock ClientCmdIdList
                            ' A repeated id makes Add throw, which skips the pruning for this
                            ' packet.
                            ClientCmdIdList.Add({Ip, Port, Now}, FRMcuCMD.MakeCmdId(receiveBytes, tNewIpPort.Ip, tNewIpPort.Port, False), , )
                            ' Items are added in time order under the lock, so item 1 is the
                            ' oldest. Entries 90 s or more old are removed from the front until
                            ' the first younger one.
                            While ClientCmdIdList.Count > 0
                                Try
                                    If Math.Abs(DateDiff("s", ClientCmdIdList(1)(2), Now)) < 90 Then
                                        Exit While
                                    Else
                                        ClientCmdIdList.Remove(1)
                                    End If
                                Catch ex As Exception
                                End Try
                            End While
                        End SyncLock
                        Exit Sub
                    End If
                End If
            End If
            ' Refunds are handled only at exactly 28 bytes; other lengths are ignored.
            If receiveBytes.Length = 28 Then
                If receiveBytes(6) = &HFE And receiveBytes(7) = &HFE And receiveBytes(13) = &H4A Then '退款命令
                    tMcuId = (CShort(receiveBytes(8) + 240) Mod 128) * 256 + receiveBytes(9)
                    tNewIpPort = DataManage.getMcuIpPort(tMcuId)
                    If tNewIpPort.Port = 0 Then
                        Udp2Send(FRMcuCMD.InputReply(receiveBytes, New Byte() {}, 8), Ip, Port)
                    Else
                        ' Reply data is bytes 18-19 echoed, the machine's four IPv4 octets, then
                        ' its port high byte first. For example, 8788 gives Int(34.33) = 34 and
                        ' 8788 Mod 256 = 84. A non-dotted address makes CByte throw before any
                        ' reply.
                        Dim ipParts() As String = Split(tNewIpPort.Ip, ".")
                        Dim replyData(7) As Byte
                        replyData(0) = receiveBytes(18) : replyData(1) = receiveBytes(19)
                        replyData(2) = CByte(ipParts(0)) : replyData(3) = CByte(ipParts(1))
                        replyData(4) = CByte(ipParts(2)) : replyData(5) = CByte(ipParts(3))
                        replyData(6) = Int(tNewIpPort.Port / 256) : replyData(7) = tNewIpPort.Port Mod 256
                        Udp2Send(FRMcuCMD.InputReply(receiveBytes, replyData, 0), Ip, Port)

                        ' The frame is then rewritten to carry the client's address and port in
                        ' bytes 20-25, laid out as in the reply, with byte 11 set to 8.
                        ipParts = Split(Ip, ".")
                        receiveBytes(11) = &H8
                        receiveBytes(20) = CByte(ipParts(0)) : receiveBytes(21) = CByte(ipParts(1))
                        receiveBytes(22) = CByte(ipParts(2)) : receiveBytes(23) = CByte(ipParts(3))
                        receiveBytes(24) = Int(Port / 256) : receiveBytes(25) = Port Mod 256
                        ' The CRC covers byte 8 through the third-last byte and is stored low byte
                        ' first.
                        Dim crc As Integer = FRMcuCMD.CRC16(receiveBytes, 8, receiveBytes.Length - 3)
                        receiveBytes(receiveBytes.Length - 2) = crc Mod 256
                        receiveBytes(receiveBytes.Length - 1) = Int(crc / 256)
                        UdpSend(receiveBytes, tNewIpPort.Ip, tNewIpPort.Port)
                    End If

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Udp2Receive(ByVal netda As Object)
        Thread.CurrentThread.Name = "客户端数据传输线程"
        Dim s As System.Net.Sockets.Socket = UdpS2.Client
        s.IOControl(-1744830452, New Byte() {0}, New Byte() {})
        Thread.CurrentThread.IsBackground = True
        Dim nPort As Integer = netda(0)
        Try
            Dim ep As New System.Net.IPEndPoint(IPAddress.Any, nPort)
            Dim receiveBytes As Byte(), udp As udp_Receive
            While (True)
                receiveBytes = UdpS2.Receive(ep)
                udp = New udp_Receive(AddressOf UdpS2_Event)
                udp.BeginInvoke(receiveBytes, ep.Address.ToString, ep.Port, Nothing, Nothing)
            End While
            UdpS2.Close()
        Catch ex As Exception

        End Try
    End Sub

    Delegate Sub udp_Receive(ByVal receiveBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)

End Module
