' Keeps door and attendance terminals in step with flagged rows in SQL Server by queuing command
' packets per terminal and sending them over UDP one at a time. Every five minutes the timer drops
' stale online entries, unanswered packets and queues, then turns rows with AutoUp = 1 into packet
' chains built by AxKQJ1. CmdLists holds each terminal's packet array, and cmdNew holds the
' 1-based index of the packet to send next, with 0 meaning idle. McuHeartbeat sends that packet
' and records it in ClientCmdIdList. On a success answer, McuAnswerCmd runs the packet's SQL,
' moves to NextId, and when the chain ends it refills the queue and sends again.
Partial Class SetupMcu
    ''' <summary>
    ''' Each entry is {packet array, time queued, terminal id}, keyed by the id as text. Entries
    ''' keep insertion order, so item 1 is always the oldest, and RefreshMcuList relies on that.
    ''' </summary>
    Dim CmdLists As New Collection
    Public cn1 As SqlClient.SqlConnection
    ''' <summary>
    ''' Each AxKQJ1 builder call leaves the packet's bytes for InceptAnnal to return and the
    ''' packet's id in SendDaId. Every queued packet is read this way straight after its builder.
    ''' </summary>
    Public WithEvents AxKQJ1 As New AlveRel.SELNERA
    Public WithEvents AxKQJ2 As New AlveRel.SELNERA
    ''' <summary>
    ''' Record of a sent packet, stored under the id MakeCmdId returns. t drives the 332-second
    ''' expiry. Mid and NextId let the answer advance the right queue, and SqlStr runs only once
    ''' that answer reports success.
    ''' </summary>
    Public Structure usCmd2Packet
        Dim Ip As String
        Dim Port As Int32
        Dim t As Date
        Dim Mid As Int16
        Dim SqlStr As String
        Dim NextId As Byte  '0指令结束
    End Structure
    ''' <summary>
    ''' One queued packet: cb is the bytes sent, and SqlStr runs after success. NextId is the
    ''' 1-based index of the next packet in the same array; for example cmd(0).NextId = 2 selects
    ''' cmd(1).
    ''' </summary>
    Public Structure usCmdPacket
        Dim cb() As Byte
        Dim CmdId As Int32
        Dim SqlStr As String
        Dim NextId As Byte  '0指令结束2起始id
    End Structure

    Private Sub UpCmdList(ByVal McuId As UInt16, ByRef cmd As Object)
        Try
            ' Remove throws when the key is absent; the Catch returns as well, so cmdNew stays 0.
            If cmd Is Nothing Then
                cmdNew(McuId) = 0
                CmdLists.Remove(McuId.ToString)
                Return
            End If
        Catch ex As Exception
            Return
        End Try
        ' Setting 1 marks the first packet as next to send. Collection.Add raises an error if the
        ' key already exists, and that error goes to the caller's handler with cmdNew already set
        ' to 1.
        cmdNew(McuId) = 1
        CmdLists.Add(New Object() {cmd, Now, McuId}, McuId.ToString)
    End Sub
    Private Sub RefreshMcuList()
        Try
            ' OnLineLists item 1 holds {id, last seen}. Entries quieter than 631 seconds go
            ' through fallMcuList, and the loop stops at the first fresh one because later items
            ' are newer.
            Do While OnLineLists.Count > 0
                If DateDiff("s", OnLineLists(1)(1), Now) < 631 Then Exit Do
                fallMcuList(OnLineLists(1)(0))
            Loop
        Catch ex As Exception
            WriteLog("刷新在线机器列表", ex.Message & " 数：" & OnLineLists.Count.ToString)
        End Try
        Try
            Do While ClientCmdIdList.Count > 0
                ' A packet unanswered for 332 seconds abandons its whole chain. The terminal's
                ' queue is cleared and the record is removed, so the rows stay flagged and are
                ' queued again on a later pass.
                If DateDiff("s", ClientCmdIdList(1).t, Now) < 332 Then Exit Do
                Dim McuId As UInt16 = ClientCmdIdList(1).Mid()
                If McuId > 0 Then UpCmdList(McuId, Nothing)
                UpClientCmdId(1, Nothing)
            Loop
        Catch ex As Exception
            WriteLog("清除超时指令1引索", ex.Message)
        End Try
        Try
            Do While CmdLists.Count > 0
                ' Queues older than 930 seconds are dropped whatever their progress, which bounds
                ' how long one terminal can stay busy.
                If DateDiff("s", CmdLists(1)(1), Now) < 930 Then Exit Do
                UpCmdList(CmdLists(1)(2), Nothing)
            Loop
        Catch ex As Exception
            WriteLog("清除超时指令2引索", ex.Message)
        End Try
    End Sub
    Private Sub AutoUpdateMcuList()
        Dim da As SqlClient.SqlDataAdapter
        da = New SqlClient.SqlDataAdapter("SELECT * FROM FR_M_McList WHERE (AutoUp = 1)", cn1)
        Dim dt As DataTable
        dt = New DataTable
        ' Fill is outside the Try, so a query failure reaches ReadDataUpdate, which reconnects and
        ' retries once.
        da.Fill(dt)
        Try
            For Each dr As DataRow In dt.Rows
                ' A row that fails is logged and skipped; the rows after it are still taken.
                Try
                    If dr("Del") Then
                        delMcuList(dr("MID"))
                        ' A deleted terminal with an SN shorter than 5 characters loses its row
                        ' and its AllMcuDa entry. With a longer SN the row is kept and only
                        ' unflagged.
                        If dr("SN").ToString.Length < 5 Then
                            AllMcuDa(dr("MID")) = Nothing
                            Dim cmd As New SqlClient.SqlCommand("DELETE FROM FR_M_McList WHERE [MID] = " & dr("MID").ToString, cn1)
                            cmd.ExecuteNonQuery()
                        Else
                            Dim cmd As New SqlClient.SqlCommand("UPDATE FR_M_McList SET AutoUp = 0 WHERE [MID] = " & dr("MID").ToString, cn1)
                            cmd.ExecuteNonQuery()
                        End If
                    Else
                        UpdateMcuList(dr("GName").ToString(), dr("MID"), "", 0, dr("nAddr"), dr("SN").ToString(), dr("Place").ToString(), dr("TableName").ToString(), CInt(dr("GId").ToString))
                        Dim cmd As New SqlClient.SqlCommand("UPDATE FR_M_McList SET AutoUp = 0 WHERE [MID] = " & dr("MID").ToString, cn1)
                        cmd.ExecuteNonQuery()
                    End If
                Catch ex As Exception
                    WriteLog("机器列表更", ex.Message)
                End Try
            Next
            dt.Clear()
            dt.Dispose()
            dt = Nothing
        Catch ex As Exception
            WriteLog("机器列表更", ex.Message)
        End Try
    End Sub
    Private Sub FR_M_Setting(ByVal McuId As UInt16)
        Dim f_w As String = ""
        Try
            If McuId > 0 Then
                ' A terminal whose queue is busy is left alone; its flagged settings wait for the
                ' next refill.
                If cmdNew(McuId) > 0 Then Exit Sub
                f_w = f_w & " AND FR_M_McList.MID = " & McuId.ToString
            End If
            f_w = "SELECT FR_M_Setting.* FROM FR_M_McList INNER JOIN FR_M_Setting ON FR_M_Setting.MID = FR_M_McList.MID WHERE (FR_M_Setting.AutoUp = 1)" & f_w
            Dim da As New SqlClient.SqlDataAdapter(f_w, cn1)
            Dim dt As New DataTable
            da.Fill(dt)
            For Each dr As DataRow In dt.Rows
                ' The ten packets form one chain: NextId runs 2 to 9. Packet 9 carries the SQL
                ' that clears AutoUp, and packet 10 is the reset.
                Dim cmd(9) As usCmdPacket
                If cmdNew(dr("MID")) <= 0 Then
                    Try
                        ' Any builder returning False leaves through Exit Try before UpCmdList, so
                        ' nothing is queued and AutoUp stays 1 for a later pass.
                        If Not AxKQJ1.EnrolModeSel(dr("MID"), dr("EnrolMode"), False) Then Exit Try

                        cmd(0).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(0).CmdId = AxKQJ1.SendDaId
                        cmd(0).SqlStr = ""
                        cmd(0).NextId = 2
                        If Not AxKQJ1.IoSet(dr("MID"), 0, dr("Control_In1")) Then Exit Try
                        cmd(1).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(1).CmdId = AxKQJ1.SendDaId
                        cmd(1).SqlStr = ""
                        cmd(1).NextId = 3
                        If Not AxKQJ1.IoSet(dr("MID"), 1, dr("Control_In2")) Then Exit Try
                        cmd(2).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(2).CmdId = AxKQJ1.SendDaId
                        cmd(2).SqlStr = ""
                        cmd(2).NextId = 4
                        If Not AxKQJ1.IoSet(dr("MID"), 2, dr("Control_Out1")) Then Exit Try
                        cmd(3).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(3).CmdId = AxKQJ1.SendDaId
                        cmd(3).SqlStr = ""
                        cmd(3).NextId = 5
                        If Not AxKQJ1.IoSet(dr("MID"), 3, dr("Control_Out2")) Then Exit Try
                        cmd(4).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(4).CmdId = AxKQJ1.SendDaId
                        cmd(4).SqlStr = ""
                        cmd(4).NextId = 6
                        If Not AxKQJ1.WriteOpenDoor(dr("MID"), dr("DoorTime")) Then Exit Try
                        cmd(5).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(5).CmdId = AxKQJ1.SendDaId
                        cmd(5).SqlStr = ""
                        cmd(5).NextId = 7
                        If Not AxKQJ1.BackLight(dr("MID"), dr("Backlit"), False) Then Exit Try
                        cmd(6).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(6).CmdId = AxKQJ1.SendDaId
                        cmd(6).SqlStr = ""
                        cmd(6).NextId = 8
                        If Not AxKQJ1.VolumeAdjust(dr("MID"), dr("Volume"), False) Then Exit Try
                        cmd(7).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(7).CmdId = AxKQJ1.SendDaId
                        cmd(7).SqlStr = ""
                        cmd(7).NextId = 9
                        If Not AxKQJ1.TimeAdjust(dr("MID"), dr("Timeju"), False) Then Exit Try

                        cmd(8).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(8).CmdId = AxKQJ1.SendDaId
                        ' Without Reboot the chain ends here, so the reset packet built next is
                        ' never sent. With Reboot, the settings are marked done on the 9th answer,
                        ' before the reset goes out.
                        cmd(8).NextId = IIf(dr("Reboot"), 10, 0)
                        cmd(8).SqlStr = "UPDATE FR_M_Setting SET AutoUp = 0, UpDt = getdate() WHERE [MID] = " & dr("MID").ToString
                        ' The reset must be built after cmd(8) has taken its bytes, because
                        ' InceptAnnal returns only the latest built packet.
                        AxKQJ1.S_RESET(dr("MID")) '重组织发重启命令*************************

                        cmd(9).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(9).CmdId = AxKQJ1.SendDaId
                        cmd(9).SqlStr = ""
                        cmd(9).NextId = 0 '0指令结束2起始id

                        UpCmdList(dr("MID"), cmd)

                    Catch ex As Exception
                        WriteLog("机器参数数据处理", ex.Message)
                        Try
                            ' A row that throws is unflagged with a failure remark, so it is not
                            ' retried on every pass.
                            Dim cmd1 As New SqlClient.SqlCommand("UPDATE FR_M_Setting SET AutoUp = 0, Remark = '自动更新失败!' WHERE MID = " & dr("MID").ToString, cn1)
                            cmd1.ExecuteNonQuery()
                        Catch ex1 As Exception
                        End Try
                    End Try
                End If
            Next
            dt.Clear()
            dt.Dispose()
            da.Dispose()
        Catch ex As Exception
            WriteLog("机器参数更新", ex.Message)
        End Try
    End Sub
    Private Sub FR_M_Tables(ByVal McuId As UInt16, ByVal daTable As Object)
        ' A numeric argument selects a table by position: 0 is FR_M_Ring and 5 is FR_M_Group. A
        ' value of 6 or more does nothing.
        If IsNumeric(daTable) Then
            Dim ts() As String = {"FR_M_Ring", "FR_M_Message", "FR_M_Holiday", "FR_M_DTime", "FR_M_TZone", "FR_M_Group"}
            If daTable >= ts.Length Then Exit Sub
            daTable = ts(daTable)
        End If
        Dim f_w As String = ""
        If McuId > 0 Then
            If cmdNew(McuId) > 0 Then Exit Sub
            f_w = f_w & " AND MID = " & McuId.ToString
        End If
        ' For each terminal only its flagged row with the lowest Id is picked, so each pass sends
        ' at most one row per table per terminal. The rest follow on later refills.
        f_w = "SELECT * FROM " & daTable & " AS a WHERE Id = (SELECT MIN(Id) FROM " & daTable & " AS b WHERE b.AutoUp = 1 AND a.MID = b.MID)" & f_w
        Dim da As New SqlClient.SqlDataAdapter(f_w, cn1)
        Dim dt As New DataTable
        da.Fill(dt)
        Try
            For Each dr As DataRow In dt.Rows
                Dim cmd(0) As usCmdPacket
                If cmdNew(dr("MID")) <= 0 Then
                    Try
                        Select Case daTable.ToLower
                            Case "FR_M_Ring".ToLower
                                If Not AxKQJ1.WriteDiabolo(dr("MID"), dr("Id"), dr("RingT"), dr("RingL"), dr("Week"), -1, 0) Then Exit Try
                            Case "FR_M_Message".ToLower
                                ' Times go over as OLE date × 24. For a value on the base OLE
                                ' date, 08:30 becomes 8.5. bNext's low bit is set as value 8 in
                                ' the mode, so Mode 2 with bNext 1 gives 10.
                                If Not AxKQJ1.InfoWrite(dr("MID"), dr("Id"), CDate(dr("TimeA")).ToOADate * 24, CDate(dr("TimeB")).ToOADate * 24, dr("Mode") Or (Int(dr("bNext")) And 1) * 8, dr("Week"), dr("Text")) Then Exit Try
                            Case "FR_M_Holiday".ToLower
                                ' The group string is Id, month-day and type, each padded to two
                                ' digits. For example Id 3, HDate 5 January and HType 1 give
                                ' "03-01-05-01".
                                If AxKQJ1.DoorHolidayGroup(dr("MID"), dr("Id").ToString.PadLeft(2, "0") & "-" & Format(dr("HDate"), "MM-dd") & "-" & dr("HType").ToString.PadLeft(2, "0"), False) = "" Then Exit Try
                            Case "FR_M_DTime".ToLower
                                If AxKQJ1.DoorTimeGroup(dr("MID"), dr("Id").ToString.PadLeft(2, "0") & "-" & dr("TimeA").ToString.PadLeft(2, "0") & "-" & dr("TimeB").ToString.PadLeft(2, "0"), False) = "" Then Exit Try
                            Case "FR_M_TZone".ToLower
                                If AxKQJ1.DoorZoneGroup(dr("MID"), dr("Id").ToString.PadLeft(2, "0") & " " & dr("tz1").ToString.PadLeft(2, "0") & " " & dr("tz2").ToString.PadLeft(2, "0") & " " & dr("tz3").ToString.PadLeft(2, "0") & " " & dr("tz4").ToString.PadLeft(2, "0"), False) = "" Then Exit Try
                            Case "FR_M_Group".ToLower
                                Dim id As String = dr("Id").ToString.PadLeft(2, "0")
                                ' Columns 2 to 16 are taken by ordinal position, so this depends
                                ' on FR_M_Group's column order.
                                For j As Integer = 2 To 16
                                    id &= " " & dr(j).ToString.PadLeft(2, "0")
                                Next
                                If AxKQJ1.DoorGGroup(dr("MID"), id, False) = "" Then Exit Try
                            ' An unknown table name queues nothing.
                            Case Else
                                Exit Try
                        End Select
                        cmd(0).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(0).CmdId = AxKQJ1.SendDaId
                        cmd(0).SqlStr = "UPDATE " & daTable & " SET AutoUp = 0, UpDT = GETDATE() WHERE MID = " & dr("MID").ToString & " AND  Id = " & dr("Id").ToString
                        cmd(0).NextId = 0

                        UpCmdList(dr("MID"), cmd)
                    Catch ex As Exception
                        WriteLog("机器数据2处理", ex.Message)
                        Try
                            ' A failed row is unflagged with a remark, the same way FR_M_Setting
                            ' handles one.
                            Dim cmd1 As New SqlClient.SqlCommand("UPDATE " & daTable & " SET AutoUp = 0, Remark = '自动更新失败!' WHERE MID = " & dr("MID").ToString & " AND  Id = " & dr("Id").ToString, cn1)
                            cmd1.ExecuteNonQuery()
                        Catch ex1 As Exception
                        End Try
                    End Try
                End If
            Next
            dt.Clear()
            dt.Dispose()
            da.Dispose()
        Catch ex As Exception
            WriteLog("机器数据2更新", ex.Message)
        End Try
    End Sub
    Private Sub FR_M_EmpList(ByVal McuId As UInt16)
        Dim f_w As String = ""
        If McuId > 0 Then
            If cmdNew(McuId) > 0 Then Exit Sub
            f_w = f_w & " WHERE MID = " & McuId.ToString
        End If
        ' Only the 8 most recently changed card rows are read per pass. Later calls from finished
        ' chains pick up the rest.
        f_w = "SELECT TOP 8 * FROM FR_M_Emp_T" & f_w & " ORDER BY UpDT DESC"
        Dim da As New SqlClient.SqlDataAdapter(f_w, cn1)
        Dim dt As New DataTable
        da.Fill(dt)
        Try
            Dim select_id As Byte = 0, McId As UInt16 = 0
            ' For one terminal, the array gets one slot per row: 8 rows give cmd(7). For all
            ' terminals it has a single slot, so each terminal is flushed after one card and then
            ' counts as busy. Each terminal therefore gets at most one card per full pass.
            If McuId > 0 And dt.Rows.Count > 0 Then select_id = dt.Rows.Count - 1
            Dim cmd(select_id) As usCmdPacket
            select_id = 0
            For Each dr As DataRow In dt.Rows
                ' Any row older than 8 months triggers a purge of every row older than 5 months.
                If DateDiff(DateInterval.Month, dr("UpDT"), Date.Now.Date) > 8 Then
                    da.SelectCommand.CommandText = "DELETE FROM FR_M_Emp_T WHERE UpDT<'" & DateAdd(DateInterval.Month, -5, Date.Now.Date).ToString("yyyy-MM-dd") & "'"
                    da.SelectCommand.ExecuteNonQuery()
                End If
                ' A change of terminal or a full array flushes the built packets. The last one
                ' gets NextId 0, and a copy is queued so that the array can be refilled.
                If McId <> dr("MID") Or select_id >= cmd.Length Then
                    If select_id > 0 Then
                        cmd(select_id - 1).NextId = 0
                        UpCmdList(McId, cmd.Clone)
                        select_id = 0
                    End If
                    McId = dr("MID")
                End If
                ' Cards are only built for an idle terminal that is still in AllMcuDa.
                If cmdNew(McId) <= 0 And Not IsNothing(AllMcuDa(McId)) Then
                    Dim Card As String
                    Try
                        Card = dr("Card").ToString
                        If dr("UpType") = 1 Then
                            ' UpType 1 enrols the card with its Da value, and any other value
                            ' deletes the card. A False result skips the card without queuing it,
                            ' so its row stays for a later pass.
                            If Not AxKQJ1.EnrolCard(McId, Card, dr("Da")) Then Continue For
                        Else
                            If Not AxKQJ1.EnrolCardDel(McId, Card) Then Continue For
                        End If
                        cmd(select_id).cb = AxKQJ1.InceptAnnal(AlveRel.InceptType.McAnswer, 0)
                        cmd(select_id).CmdId = AxKQJ1.SendDaId
                        cmd(select_id).SqlStr = "DELETE FROM FR_M_Emp_T WHERE MID=" & McId.ToString & " AND Card=N'" & Card.Replace("'", "''") & "'"
                        ' The packet at 0-based slot k points to 1-based k + 2, which is the next
                        ' slot. The final packet is set to 0 at flush time.
                        cmd(select_id).NextId = select_id + 2
                        select_id += 1
                    Catch ex As Exception
                        ' A card that throws is removed from EmpList_0 for that terminal, not from
                        ' FR_M_Emp_T.
                        Dim cmd1 As New SqlClient.SqlCommand("DELETE FROM EmpList_0 WHERE MID = " & McId.ToString & " AND Card = @Card", cn1)
                        cmd1.Parameters.AddWithValue("@Card", dr("Card").ToString)
                        cmd1.ExecuteNonQuery()
                        Debug.Print(ex.Message & Now)
                    End Try
                End If
            Next
            ' Flushes the packets left over for the last terminal read.
            If select_id > 0 Then
                cmd(select_id - 1).NextId = 0
                UpCmdList(McId, cmd.Clone)
                select_id = 0
            End If
            dt.Clear()
            dt.Dispose()
            da.Dispose()
        Catch ex As Exception
            WriteLog("名单更新", ex.Message)
        End Try
    End Sub

    Public Sub McuHeartbeat(ByVal e As Object)
        Try
            ' An idle terminal sends nothing. When cmdNew is 3, for example, cmd(2) from the
            ' stored array is sent.
            If cmdNew(e) = 0 Then Exit Sub
            Dim cmd As usCmdPacket = CmdLists(e.ToString)(0)(cmdNew(e) - 1)
            Dim McIp As IpAndPort = getMcuIpPort(e)
            ' With no known port nothing is sent and the queue stays. The next heartbeat tries
            ' again.
            If McIp.Port > 0 Then
                Dim cmd2 As New usCmd2Packet
                cmd2.Ip = "127.0.0.1"
                cmd2.Port = CType(UdpS1.Client.LocalEndPoint, Net.IPEndPoint).Port
                cmd2.Mid = e
                cmd2.t = Now
                cmd2.SqlStr = cmd.SqlStr
                cmd2.NextId = cmd.NextId
                UpClientCmdId(MakeCmdId(cmd.cb, McIp.Ip, McIp.Port, False), cmd2)
                ' Sent after it is recorded, so that an answer cannot arrive before its command.
                UdpSend(cmd.cb, McIp.Ip, McIp.Port)
            End If
        Catch ex As Exception
            ' Any error, such as a terminal with no stored queue, clears the queue so that the
            ' terminal becomes idle again.
            UpCmdList(e, Nothing)
        End Try
    End Sub
    Public Sub McuAnswerCmd(ByVal e As Object)
        Try
            ' e(0) is the command id recorded by McuHeartbeat. A non-zero status changes nothing,
            ' and the record expires after 332 seconds in RefreshMcuList.
            If e(1) = 0 Then '回答是名单命令0是成功
                Dim cmd2 As usCmd2Packet = ClientCmdIdList(e(0))
                UpClientCmdId(e(0), Nothing)
                ' Advancing before running the SQL means a failing statement still moves the chain
                ' on, because the error is only printed.
                cmdNew(cmd2.Mid) = cmd2.NextId

                If cmd2.SqlStr.Length > 2 Then
                    If OpenMsSqlConn(cn1) Then
                        Dim cmd As New SqlClient.SqlCommand(cmd2.SqlStr, cn1)
                        cmd.ExecuteNonQuery()
                    End If
                End If
                ' At the end of the chain the queue is cleared and ReadDataUpdate may queue a new
                ' chain for this terminal. The heartbeat call then sends its first packet straight
                ' away.
                If cmd2.NextId <= 0 Then
                    UpCmdList(cmd2.Mid, Nothing)
                    ReadDataUpdate(cmd2.Mid)
                End If
                '2019-10-26 发心跳
                McuHeartbeat(cmd2.Mid)
            End If
        Catch ex As Exception
            Debug.Print(ex.Message & Now)
        End Try
    End Sub


    Public Sub AddEnrolCard(ByVal bg() As Byte, ByVal Ip As String, ByVal Port As Integer)
        Dim Card As String = "0"
        Try
            If Not OpenMsSqlConn(cn1) Then Exit Sub
            ' The terminal id is little-endian in bytes 2 and 3: bytes 34 and 12 in hex give
            ' 0x1234, which is 4660.
            Dim _mid As UInt16 = bg(3) * 256 + bg(2)
            If Not IsNothing(AllMcuDa(_mid)) Then
                Dim enrolName As String = vbNullString
                ' When bit value 4 of ReplyVal is clear, enrolName stays Nothing and every card gets
                ' the rejection text.
                If (ReplyVal And 4) = 0 Then
                Else
                    Dim tn As String = "FR_M_Emp_" & AllMcuDa(_mid).SubItems(AllMcuDaType.LVMcuGID).Text
                    ' Bytes 4 to 7 are read big-endian as hex, then written in decimal padded to
                    ' 10 digits. For example 00 01 E2 40 gives "0000123456".
                    Card = CLng("&H" & Hex(bg(4)).PadLeft(2, "0") & Hex(bg(5)).PadLeft(2, "0") & Hex(bg(6)).PadLeft(2, "0") & Hex(bg(7)).PadLeft(2, "0")).ToString.PadLeft(10, "0")
                    ' The query reads the employee table named by the terminal's group. Rows with
                    ' UpType bit 1 set match. ORDER BY MID DESC prefers a row for this terminal
                    ' over a shared row with MID 0.
                    Dim da As New SqlClient.SqlDataAdapter("SELECT Da FROM " & tn & " WHERE (UpType & 1)>0 AND (MID = 0 OR MID = " & _mid.ToString & ") AND Card=" & Card & " ORDER BY MID DESC", cn1)
                    Dim dt As New DataTable
                    Try
                        If da.Fill(dt) > 0 Then enrolName = dt.Rows(0)(0)
                    Catch ex As Exception
                        CloseSqlConn(cn1, True)
                        OpenMsSqlConn(cn1)
                        If da.Fill(dt) > 0 Then enrolName = dt.Rows(0)(0)
                    End Try
                    dt.Clear()
                    dt.Dispose()
                    da.Dispose()
                End If
                If Not IsNothing(enrolName) Then
                    SetupData.AxKQJ2.SendDaId = -3
                    ' RegModeVal is shifted into the upper four bits (×16). The reply goes
                    ' straight back to the sender's address and skips the queue.
                    SetupData.AxKQJ2.EnrolCard(_mid, Card, enrolName, 0, RegModeVal * &H10)
                    UdpSend(SetupData.AxKQJ2.InceptAnnal(AlveRel.InceptType.McAnswer).Clone, Ip, Port)
                Else
                    UdpSend(SendTextToMcu(_mid, "-非法卡-", 2), Ip, Port)
                End If
            End If
        Catch ex As Exception
            WriteLog("名单在线注册", ex.Message)
        End Try
    End Sub

    Private Sub AxKQJ1_SendACKEvent(ByVal Send_Id As Integer, ByVal ErrId As Integer) Handles AxKQJ1.SendACKEvent
        ' Only ErrId -2 is acted on. It is written into SendDaId, the property the builders read
        ' as a packet's CmdId.
        If ErrId = -2 Then
            AxKQJ1.SendDaId = -2
        Else
        End If
    End Sub
    Private Sub AxKQJ2_SendACKEvent(ByVal Send_Id As Integer, ByVal ErrId As Integer) Handles AxKQJ2.SendACKEvent
        If ErrId = -2 Then
            AxKQJ2.SendDaId = -2
        Else
        End If
    End Sub

    Private Sub ReadDataUpdate(ByVal McuId As UInt16)
        ' i allows a single retry: after the first error the connection is closed and the whole
        ' update runs once more.
        Dim i As Byte = 0
Start_We:
        Try
            If Not OpenMsSqlConn(cn1) Then Exit Sub
            ' Only a full pass (McuId 0) applies terminal-list changes first.
            If McuId = 0 Then AutoUpdateMcuList()
            ' A single terminal is refilled only when its queue is idle. Settings go first, then
            ' the six tables, then the card list.
            If McuId = 0 Or cmdNew(McuId) = 0 Then
                FR_M_Setting(McuId)
                For dIndex As Integer = 0 To 5
                    FR_M_Tables(McuId, dIndex)
                Next
                FR_M_EmpList(McuId)
            End If
        Catch ex As Exception
            CloseSqlConn(cn1, True)
            If i = 0 Then
                i = 1
                GoTo Start_We
            End If
        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' The timer is stopped while the work runs, so ticks cannot overlap. After the first
            ' tick it fires every 300000 ms (5 minutes). If CloseForm clears Tag while a tick is
            ' running, the timer is not started again.
            Timer1.Tag = True
            Timer1.Enabled = False
            Timer1.Interval = 300000
            RefreshMcuList()
            ReadDataUpdate(0)
        Catch ex As Exception
            WriteLog("自动更新检测", ex.Message)
        End Try
        Timer1.Enabled = Timer1.Tag
    End Sub

    Private Sub SetupMcu_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        CloseSqlConn(cn1, True)
    End Sub
    Public Sub CloseForm()
        Timer1.Enabled = False
        ' Clearing Tag keeps a tick that is already running from starting the timer again.
        Timer1.Tag = False
        Me.Close()
    End Sub
End Class
