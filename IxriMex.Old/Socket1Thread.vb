Imports System.Threading
Imports System.Net
Imports AlveRel

Partial Module Socket1Thread
    Public UdpS1 As System.Net.Sockets.UdpClient
    Private Const ReplyVal As Byte = 30 '为了兼容新命令，故返回小于30，在写入命令时，大于等于命令码，则加1
    Private NewVer(32767) As Boolean '支持新版命令过滤

    ''' <summary>
    ''' Send failures are swallowed, so callers get no sign that a datagram was not delivered.
    ''' </summary>
    Public Sub UdpSend(ByVal SendBytes As Byte(), ByVal Ip As String, ByVal Port As Integer)
        Try
            UdpS1.Send(SendBytes, SendBytes.Length, Ip, Port)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Receive loop for UdpS1. netda(0) gives the port. Each datagram goes to UdpS1_Event through
    ''' the delegate's BeginInvoke, so handlers run on pool threads while this loop goes straight
    ''' back to waiting. Handlers can therefore overlap and finish in any order, and any receive
    ''' error ends the loop.
    ''' </summary>
    Public Sub UdpReceive(ByVal netda As Object)
        Thread.CurrentThread.Name = "机器数据传输线程"
        Dim s As System.Net.Sockets.Socket = UdpS1.Client
        s.IOControl(-1744830452, New Byte() {0}, New Byte() {})
        Thread.CurrentThread.IsBackground = True
        Dim nPort As Integer = netda(0)
        Try
            Dim ep As New System.Net.IPEndPoint(IPAddress.Any, nPort)
            Dim receiveBytes As Byte(), udp As udp_Receive
            While (True)
                ' Receive blocks, then rewrites ep with the sender's address and port.
                receiveBytes = UdpS1.Receive(ep)
                udp = New udp_Receive(AddressOf UdpS1_Event)
                udp.BeginInvoke(receiveBytes, ep.Address.ToString, ep.Port, Nothing, Nothing)
            End While
            UdpS1.Close()
        Catch ex As Exception

        End Try
    End Sub

    Delegate Sub udp_Receive(ByVal receiveBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)
End Module
