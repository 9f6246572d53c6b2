Partial Module Socket1Thread
    ''' <summary>
    ''' Every frame from a terminal arrives here. Frames from a terminal (stubs/Device follows this):
    '''   F6 answer to a command (FRMcuCMD.InputReply): F6, MID low, error number (0 = done), reply
    '''      length, sequence id, command code, data, CRC16 over 0..n-3.
    ''' The terminal's own frames: kind, b1, MID low, MID high, body, CRC16 (low first) over 0..n-3.
    '''   F1 heartbeat: b1 = protocol version (2 and above: new version), body = SN (10 ASCII
    '''      characters), then the terminal's record address (3 bytes, low first).
    '''   F2 records:   b1 = record count n, body = address of the first record (3 bytes, low first),
    '''      then n records of 11 bytes: card (4 bytes, high first), time yy MM dd HH mm ss (each
    '''      byte's hex digits are the decimal digits), flag. ReplyMcu acknowledges the address of
    '''      the last record stored; the terminal resends until then.
    '''   F3 card enrol request: b1 = 0, body = card (4 bytes, high first) (SetupMcu.AddEnrolCard).
    '''   F4 location: b1 = 0, body = the location text (UTF-8): position, battery, signal.
    ''' </summary>
    Private Sub UdpS1_Event(ByVal receiveBytes() As Byte, ByVal Ip As String, ByVal Port As Integer)
        Try
            If toPort > 0 Then UdpSend(receiveBytes, "127.0.0.1", toPort)
            Dim n As Integer = receiveBytes.Length
            If n < 6 Then Exit Sub
            If CRC16(receiveBytes, 0, n - 3) <> receiveBytes(n - 2) + receiveBytes(n - 1) * 256 Then Exit Sub
            If receiveBytes(0) = &HF6 Then
                ' An answer finds its command: the server's own go to SetupMcu, relayed ones back
                ' to their client.
                Dim key As String = MakeCmdId(receiveBytes, Ip, Port, True)
                Dim cmd As Object = Nothing
                Try
                    cmd = ClientCmdIdList(key)
                Catch ex As Exception
                    Exit Sub
                End Try
                If TypeOf cmd Is SetupMcu.usCmd2Packet Then
                    SetupData.BeginInvoke(New dl_ReInvoke(AddressOf SetupData.McuAnswerCmd), New Object() {New Object() {key, receiveBytes(2)}})
                Else
                    UpClientCmdId(key, Nothing)
                    Udp2Send(receiveBytes, cmd.Ip, cmd.Port)
                End If
                Exit Sub
            End If
            Dim McuId As UInt16 = receiveBytes(3) * 256 + receiveBytes(2)
            Select Case receiveBytes(0)
                Case &HF1
                    If n < 19 Then Exit Sub
                    Dim SN As String = Text.Encoding.ASCII.GetString(receiveBytes, 4, 10)
                    Dim addr As Integer = McuNoteAddr(McuId, SN)
                    ' -3: an unknown machine, or one whose SN differs; -2: the temporary number.
                    If addr = -3 Then Exit Sub
                    If addr = -2 And IsNothing(AllMcuDa(McuId)) Then UpdateMcuList("临时机号", McuId, Ip, Port, -1, SN, "", "", 0)
                    NewVer(McuId) = receiveBytes(1) >= 2
                    UpMcuLastTime(McuId, True)
                    Dim itm As ListViewItem = AllMcuDa(McuId)
                    itm.SubItems(AllMcuDaType.LVMcuIp).Text = Ip
                    itm.SubItems(AllMcuDaType.LVMcuPort).Text = Port.ToString
                    itm.ImageIndex = 1
                    itm.ForeColor = Color.Black
                    MainForm.BeginInvoke(New Invoke_McuDa(AddressOf MainForm.UpMcuList), itm.Clone)
                    SetupData.BeginInvoke(New dl_ReInvoke(AddressOf SetupData.McuHeartbeat), New Object() {McuId})
                Case &HF2
                    If n < 9 + receiveBytes(1) * 11 Or McuNoteAddr(McuId) < -1 Then Exit Sub
                    SyncLock KQNoteList
                        KQNoteList.Add(New Object() {receiveBytes, Ip, Port})
                    End SyncLock
                    DataThread.BeginInvoke(New dl_Invoke(AddressOf addNewNote))
                Case &HF3
                    If n < 10 Then Exit Sub
                    SetupData.BeginInvoke(New MethodInvoker(Sub() SetupData.AddEnrolCard(receiveBytes, Ip, Port)))
                Case &HF4
                    If IsNothing(AllMcuDa(McuId)) Then Exit Sub
                    Dim Locat As String = Text.Encoding.UTF8.GetString(receiveBytes, 4, n - 6)
                    AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuLocat).Text = Locat
                    If locatSave Then DataThread.BeginInvoke(New dl_ReInvoke(AddressOf SaveLocation), New Object() {New Object() {McuId, Locat}})
            End Select
        Catch ex As Exception
            WriteLog("机器数据处理", ex.Message)
        End Try
    End Sub
End Module
