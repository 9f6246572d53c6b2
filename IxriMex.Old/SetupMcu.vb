' Keeps device configuration in step with SQL tables. Rows marked AutoUp = 1 become queued command
' batches, which are sent one step at a time over UDP. ReadDataUpdate reads the tables in a fixed
' order and stores at most one batch per MID in CmdLists, setting DataManage.cmdNew(MID) to &H80
' plus the current step index. McuHeartbeat sends the current step and records it in
' Socket2Thread.ClientCmdIdList. McuAnswerCmd advances the step on a zero answer and, after the
' last step, runs the batch's completion SQL and queues the next batch, while Timer1 drives the
' periodic reload and RefreshMcuList drops entries that waited too long.
Imports System.Data.SqlClient
Imports AlveRel


Class SetupMcu
    '命令队列集合
    Private CmdLists As New Collection
    ''' <summary>
    ''' WithEvents is what lets AxKQJ_SendACKEvent attach through its Handles clause.
    ''' </summary>
    Public WithEvents AxKQJ As SELNERA = New SELNERAClass

    '在线列表化
    Private Sub RefreshMcuList()
        Try
            ' The loop ends only when the first entry is younger than 630 s or the list is empty,
            ' so it depends on fallMcuList taking that first entry out. Math.Abs also treats a
            ' time in the future as old, so an entry 700 s ahead is dropped too.
            While (DataManage.OnLineLists.Count > 0)
                If Math.Abs(DateDiff("s", DataManage.OnLineLists(1)(1), Now)) < 630 Then
                    Exit While
                End If
                DataManage.fallMcuList(DataManage.OnLineLists(1)(0))
            End While
        Catch ex As Exception

        End Try

        Try
            '清理时间超过..的控制器的命令ID
            ' UdpS2_Event changes the list on other threads: one at a time changes it.
            SyncLock Socket2Thread.ClientCmdIdList
                ' A sent step with no answer after 330 s frees its MID: cmdNew goes back to 0 and
                ' the batch is dropped. The table rows still have AutoUp = 1, so the next
                ' ReadDataUpdate queues them again.
                While Socket2Thread.ClientCmdIdList.Count > 0
                    If Math.Abs(DateDiff("s", Socket2Thread.ClientCmdIdList(1)(2), Now)) < 330 Then Exit While
                    Try
                        Dim aMcuId As Integer = Socket2Thread.ClientCmdIdList(1)(3)
                        DataManage.cmdNew(aMcuId) = 0
                        CmdLists.Remove(aMcuId.ToString)
                    Catch ex As Exception
                    End Try

                    ' Kept in a separate Try so the entry is removed even when resetting the MID
                    ' failed; otherwise the same first entry would be met on every pass.
                    Try
                        Socket2Thread.ClientCmdIdList.Remove(1)
                    Catch ex As Exception

                    End Try

                End While
            End SyncLock
        Catch ex As Exception

        End Try

        Try
            ' Batches older than 930 s are dropped here without touching cmdNew.
            While CmdLists.Count > 0
                If Math.Abs(DateDiff("s", CmdLists(1)(1), Now)) < 930 Then Exit While
                CmdLists.Remove(1)
            End While
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Applies pending device-list changes. A row with Del set is removed from DataManage; if its
    ''' SN is shorter than 5 characters the database row is deleted too, otherwise only its AutoUp
    ''' is cleared. Other rows update DataManage and then have AutoUp cleared.
    ''' </summary>
    Private Sub AutoUpdateMcuList()
        Try
            Dim da_FR_M_McList As New SqlDataAdapter("SELECT * FROM FR_M_McList WHERE (AutoUp = 1)", cnn)

            Dim dt_FR_M_McList As New DataTable
            da_FR_M_McList.Fill(dt_FR_M_McList)

            ' A row that fails keeps AutoUp = 1 and is taken again on the next run.
            For Each dr_FR_M_McList As DataRow In dt_FR_M_McList.Rows
                ' A row that fails is skipped; the rows after it are still taken.
                Try
                    If CBool(dr_FR_M_McList("Del")) = True Then
                        DataManage.delMcuList(dr_FR_M_McList("MID"))
                        If dr_FR_M_McList("SN").ToString.Length < 5 Then
                            DataManage.AllMcuDa(dr_FR_M_McList("MID")) = Nothing
                            Dim cmd_FR_M_McList As New SqlCommand("DELETE FROM FR_M_McList WHERE [MID] = @MID", cnn)
                            cmd_FR_M_McList.Parameters.AddWithValue("@MID", dr_FR_M_McList("MID"))
                            cmd_FR_M_McList.ExecuteNonQuery()
                        Else
                            Dim cmd_FR_M_McList As New SqlCommand("UPDATE FR_M_McList SET AutoUp = 0 WHERE [MID] = @MID", cnn)
                            cmd_FR_M_McList.Parameters.AddWithValue("@MID", dr_FR_M_McList("MID"))
                            cmd_FR_M_McList.ExecuteNonQuery()
                        End If
                    Else
                        DataManage.UpdateMcuList(dr_FR_M_McList("GName").ToString, dr_FR_M_McList("MID"), "", 0, dr_FR_M_McList("nAddr"), dr_FR_M_McList("SN").ToString, dr_FR_M_McList("Place").ToString, dr_FR_M_McList("TableName").ToString)
                        Dim cmd_FR_M_McList As New SqlCommand("UPDATE FR_M_McList SET AutoUp = 0 WHERE [MID] = @MID", cnn)
                        cmd_FR_M_McList.Parameters.AddWithValue("@MID", dr_FR_M_McList("MID"))
                        cmd_FR_M_McList.ExecuteNonQuery()
                    End If
                Catch ex As Exception
                End Try
            Next
            dt_FR_M_McList.Clear()
            dt_FR_M_McList.Dispose()
            dt_FR_M_McList = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' McuID 0 takes every device with pending settings; a positive McuID takes only that device,
    ''' and only if it has no batch in progress.
    ''' </summary>
    Private Sub FR_M_Setting(ByVal McuID As Integer)
        Dim Select_cmd As String = ""
        If McuID > 0 Then
            If DataManage.cmdNew(McuID) > 0 Then Exit Sub
            Select_cmd = Select_cmd & " AND FR_M_McList.MID = " & McuID.ToString
        End If
        Select_cmd = "SELECT FR_M_Setting.* FROM FR_M_McList INNER JOIN FR_M_Setting ON FR_M_Setting.MID = FR_M_McList.MID WHERE (FR_M_Setting.AutoUp = 1)" & Select_cmd
        Try
            Dim da_FR_M_Setting As New SqlDataAdapter(Select_cmd, cnn)

            Dim dt_FR_M_Setting As New DataTable
            da_FR_M_Setting.Fill(dt_FR_M_Setting)
            Dim uCommands() As Object
            ' Sent once before the loop, not once per device.
            AxKQJ.SendUserCode("#00-00-1")
            For Each dr_FR_M_Setting As DataRow In dt_FR_M_Setting.Rows
                ' Ten steps are built. Slot 3 of each step holds the value that McuAnswerCmd
                ' compares with step+1. Steps 0 to 7 hold 1 to 8, so the batch always goes on past
                ' them. Step 8 holds 9 when Reboot is set, so the batch goes on to the S_RESET
                ' step 9; otherwise it holds 0, so the batch ends after step 8.
                ReDim uCommands(9)
                If DataManage.cmdNew(dr_FR_M_Setting("MID")) <= 0 Then
                    Try
                        ' Each slot is filled only after its builder call returns True. A False
                        ' skips the device and leaves its row at AutoUp = 1 for a later pass, with
                        ' nothing queued.
                        If AxKQJ.EnrolModeSel(dr_FR_M_Setting("MID"), dr_FR_M_Setting("EnrolMode"), False) = False Then Continue For
                        uCommands(0) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 1, ""}
                        If AxKQJ.IoSet(dr_FR_M_Setting("MID"), 0, dr_FR_M_Setting("Control_In1")) = False Then Continue For
                        uCommands(1) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 2, ""}
                        If AxKQJ.IoSet(dr_FR_M_Setting("MID"), 1, dr_FR_M_Setting("Control_In2")) = False Then Continue For
                        uCommands(2) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 3, ""}
                        If AxKQJ.IoSet(dr_FR_M_Setting("MID"), 2, dr_FR_M_Setting("Control_Out1")) = False Then Continue For
                        uCommands(3) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 4, ""}
                        If AxKQJ.IoSet(dr_FR_M_Setting("MID"), 3, dr_FR_M_Setting("Control_Out2")) = False Then Continue For

                        uCommands(4) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 5, ""}
                        If AxKQJ.WriteOpenDoor(dr_FR_M_Setting("MID"), dr_FR_M_Setting("DoorTime")) = False Then Continue For
                        uCommands(5) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 6, ""}
                        If AxKQJ.BackLight(dr_FR_M_Setting("MID"), dr_FR_M_Setting("Backlit"), False) = False Then Continue For
                        uCommands(6) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 7, ""}
                        If AxKQJ.VolumeAdjust(dr_FR_M_Setting("MID"), dr_FR_M_Setting("Volume"), False) = False Then Continue For
                        uCommands(7) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 8, ""}
                        If AxKQJ.TimeAdjust(dr_FR_M_Setting("MID"), dr_FR_M_Setting("Timeju"), False) = False Then Continue For
                        ' Both of the last two steps carry the completion SQL, because either of
                        ' them can be the final step depending on Reboot.
                        uCommands(8) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, IIf(dr_FR_M_Setting("Reboot") = True, 9, 0), "UPDATE FR_M_Setting SET AutoUp = 0, UpDt = getdate() WHERE [MID] = " & dr_FR_M_Setting("MID").ToString}
                        AxKQJ.S_RESET(dr_FR_M_Setting("MID"))
                        uCommands(9) = New Object() {dr_FR_M_Setting("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 0, "UPDATE FR_M_Setting SET AutoUp = 0, UpDt = getdate() WHERE [MID] = " & dr_FR_M_Setting("MID").ToString}
                        ' Setting cmdNew to &H80 marks step 0 as current, since &H80 Mod 32 = 0.
                        ' It also makes the later readers in the same ReadDataUpdate pass skip
                        ' this MID.
                        CmdLists.Add(New Object() {uCommands, Now}, dr_FR_M_Setting("MID").ToString)
                        DataManage.cmdNew(dr_FR_M_Setting("MID")) = &H80
                    Catch ex As Exception
                        ' An exception while building clears AutoUp and writes the failure remark,
                        ' so this row is not retried automatically.
                        Dim cmd_FR_M_Setting As New SqlCommand("UPDATE FR_M_Setting SET AutoUp = 0, Remark = '自动更新失败!' WHERE MID = @MID", cnn)
                        cmd_FR_M_Setting.Parameters.AddWithValue("@MID", dr_FR_M_Setting("MID"))
                        cmd_FR_M_Setting.ExecuteNonQuery()
                    End Try
                End If
            Next
            dt_FR_M_Setting.Clear()
            dt_FR_M_Setting.Dispose()
            da_FR_M_Setting.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' daTable may be an index from 0 to 5, which is mapped to a table name; an index of 6 or more
    ''' does nothing. Each call queues a one-step batch for at most one row per device.
    ''' </summary>
    Private Sub FR_M_Tables(ByVal McuID As Integer, ByVal daTable As Object)
        If IsNumeric(daTable) Then
            Dim Tabs() As String = {"FR_M_Ring", "FR_M_Message", "FR_M_Holiday", "FR_M_DTime", "FR_M_TZone", "FR_M_Group"}
            If daTable >= Tabs.Length Then Return
            daTable = Tabs(daTable)
        End If
        Dim Select_cmd As String = ""
        Try
            If McuID > 0 Then
                If DataManage.cmdNew(McuID) > 0 Then Return
                Select_cmd = Select_cmd & " AND MID = " & McuID.ToString
            End If
            ' The subquery picks, for each MID, the pending row with the smallest Id. Rows are
            ' therefore sent one at a time in Id order, each on a later pass.
            Select_cmd = "SELECT * FROM " & daTable & " AS a WHERE Id = (SELECT MIN(Id) FROM " & daTable & " AS b WHERE b.AutoUp = 1 AND a.MID = b.MID)" & Select_cmd
            Dim da_FR_M_Ring As New SqlDataAdapter(Select_cmd, cnn)

            Dim dt_FR_M_Ring As New DataTable
            da_FR_M_Ring.Fill(dt_FR_M_Ring)
            Dim uCommands() As Object
            For Each dr_FR_M_Ring As DataRow In dt_FR_M_Ring.Rows
                ReDim uCommands(0)
                If DataManage.cmdNew(dr_FR_M_Ring("MID")) <= 0 Then
                    Try
                        Select Case daTable.ToLower
                            Case "FR_M_Ring".ToLower
                                If AxKQJ.WriteDiabolo(dr_FR_M_Ring("MID"), dr_FR_M_Ring("Id"), dr_FR_M_Ring("RingT"), dr_FR_M_Ring("RingL"), dr_FR_M_Ring("Week"), True, 0) = False Then Continue For
                            Case "FR_M_Message".ToLower
                                ' ToOADate*24 turns the value into hours; a value holding only
                                ' 08:30 gives 0.354166 days, which is 8.5 hours. Bit 3 of the mode
                                ' is set when bNext is odd, so Mode 2 with bNext 1 sends 10.
                                If AxKQJ.InfoWrite(dr_FR_M_Ring("MID"), dr_FR_M_Ring("Id"), CDate(dr_FR_M_Ring("TimeA")).ToOADate * 24, CDate(dr_FR_M_Ring("TimeB")).ToOADate * 24, dr_FR_M_Ring("Mode") Or (Int(dr_FR_M_Ring("bNext")) And &H1) * 8, dr_FR_M_Ring("Week"), dr_FR_M_Ring("Text")) = False Then Continue For
                            Case "FR_M_Holiday".ToLower
                                ' These builders return an empty string on failure. For example,
                                ' Id 3 and HType 1 give 03-MM-dd-01 around the date.
                                If AxKQJ.DoorHolidayGroup(dr_FR_M_Ring("MID"), dr_FR_M_Ring("Id").ToString.PadLeft(2, "0") & "-" & Format(dr_FR_M_Ring("HDate"), "MM-dd") & "-" & dr_FR_M_Ring("HType").ToString.PadLeft(2, "0"), False) = "" Then Continue For
                            Case "FR_M_DTime".ToLower
                                ' Id 3, TimeA 8 and TimeB 17 give 03-08-17.
                                If AxKQJ.DoorTimeGroup(dr_FR_M_Ring("MID"), dr_FR_M_Ring("Id").ToString.PadLeft(2, "0") & "-" & dr_FR_M_Ring("TimeA").ToString.PadLeft(2, "0") & "-" & dr_FR_M_Ring("TimeB").ToString.PadLeft(2, "0"), False) = "" Then Continue For
                            Case "FR_M_TZone".ToLower
                                If AxKQJ.DoorZoneGroup(dr_FR_M_Ring("MID"), dr_FR_M_Ring("Id").ToString.PadLeft(2, "0") & " " & dr_FR_M_Ring("tz1").ToString.PadLeft(2, "0") & " " & dr_FR_M_Ring("tz2").ToString.PadLeft(2, "0") & " " & dr_FR_M_Ring("tz3").ToString.PadLeft(2, "0") & " " & dr_FR_M_Ring("tz4").ToString.PadLeft(2, "0"), False) = "" Then Continue For
                            Case "FR_M_Group".ToLower
                                Dim aSendString As String = dr_FR_M_Ring("Id").ToString.PadLeft(2, "0")
                                ' Columns are taken by position, 2 through 16, so this depends on
                                ' the column order of FR_M_Group. Id plus these 15 values gives 16
                                ' two-digit fields separated by spaces.
                                For aV As Integer = 2 To 16
                                    aSendString = aSendString & " " & dr_FR_M_Ring(aV).ToString.PadLeft(2, "0")
                                Next
                                If AxKQJ.DoorGGroup(dr_FR_M_Ring("MID"), aSendString, False) = "" Then Continue For
                            Case Else
                                Continue For
                        End Select
                        ' End marker 0 means the first acknowledgement finishes the batch and runs
                        ' this UPDATE for this MID and Id.
                        uCommands(0) = New Object() {dr_FR_M_Ring("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 0, "UPDATE " & daTable & " SET AutoUp = 0, UpDT = GETDATE() WHERE MID = " & dr_FR_M_Ring("MID").ToString & " AND  Id = " & dr_FR_M_Ring("Id").ToString}
                        CmdLists.Add(New Object() {uCommands, Now}, dr_FR_M_Ring("MID").ToString)
                        DataManage.cmdNew(dr_FR_M_Ring("MID")) = &H80
                    Catch ex As Exception
                        Dim cmd_FR_M_Ring As New SqlCommand("UPDATE " & daTable & " SET AutoUp = 0, Remark = '自动更新失败!' WHERE MID = @MID AND  Id = @Id", cnn)
                        cmd_FR_M_Ring.Parameters.AddWithValue("@MID", dr_FR_M_Ring("MID"))
                        cmd_FR_M_Ring.Parameters.AddWithValue("@Id", dr_FR_M_Ring("Id"))
                        cmd_FR_M_Ring.ExecuteNonQuery()
                    End Try
                End If
            Next
            dt_FR_M_Ring.Clear()
            dt_FR_M_Ring.Dispose()
            da_FR_M_Ring.Dispose()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Queues one card change per device, taking the smallest pending Card each time.
    ''' </summary>
    Private Sub FR_M_EmpList(ByVal McuID As Integer)
        Dim Select_cmd As String = ""
        Try
            If McuID > 0 Then
                If DataManage.cmdNew(McuID) > 0 Then Exit Sub
                Select_cmd = Select_cmd & " AND MID = " & McuID.ToString
            End If
            Select_cmd = "SELECT * FROM FR_M_EmpList AS a WHERE Card = (SELECT MIN(Card) FROM FR_M_EmpList AS b WHERE b.AutoUp = 1 AND a.MID = b.MID)" & Select_cmd
            Dim da_FR_M_EmpList As New SqlDataAdapter(Select_cmd, cnn)

            Dim dt_FR_M_EmpList As New DataTable
            da_FR_M_EmpList.Fill(dt_FR_M_EmpList)
            Dim uCommands() As Object
            Dim mUpType As Integer
            Dim mCard As String
            Dim mOldCard As String
            For Each dr_FR_M_EmpList As DataRow In dt_FR_M_EmpList.Rows
                ReDim uCommands(1)
                If DataManage.cmdNew(dr_FR_M_EmpList("MID")) <= 0 Then
                    Try
                        mUpType = dr_FR_M_EmpList("UpType")
                        mCard = dr_FR_M_EmpList("Card")
                        mOldCard = dr_FR_M_EmpList("oldCard").ToString
                        ' UpType bit &H2 forces a delete only: oldCard is set equal to the card,
                        ' so the enrol step below is skipped.
                        If (mUpType And &H2) > 0 Then
                            mOldCard = mCard
                        End If
                        ' UpType bit &H80 makes the completion SQL delete the row instead of
                        ' clearing AutoUp.
                        If (mUpType And &H80) <> 0 Then
                            Select_cmd = "DELETE FROM FR_M_EmpList WHERE [MID] = " & dr_FR_M_EmpList("MID").ToString & " AND Card = '" & mCard.Replace("'", "''") & "'"
                        Else
                            Select_cmd = "UPDATE FR_M_EmpList SET AutoUp = 0, oldCard='', UpDT = GETDATE() WHERE [MID] = " & dr_FR_M_EmpList("MID").ToString & " AND Card = '" & mCard.Replace("'", "''") & "'"
                        End If
                        Dim xCommId As Integer = 0
                        ' An old card longer than 2 characters is deleted first. Its end marker is
                        ' 1 when a new card follows, so the batch goes on to step 1; it is 0 when
                        ' the delete alone is the whole batch.
                        If mOldCard.Length > 2 Then
                            If AxKQJ.EnrolCardDel(dr_FR_M_EmpList("MID"), mOldCard) = False Then Continue For
                            uCommands(xCommId) = New Object() {dr_FR_M_EmpList("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, IIf(mOldCard = mCard, 0, 1), Select_cmd}
                            xCommId = xCommId + 1
                        End If
                        If mOldCard <> mCard Then
                            ' The last argument packs two columns into one number: spid 1 and msg
                            ' 5 give 261.
                            If AxKQJ.EnrolCard(dr_FR_M_EmpList("MID"), mCard, dr_FR_M_EmpList("Name"), dr_FR_M_EmpList("PG0"), dr_FR_M_EmpList("PG1"), dr_FR_M_EmpList("spid") * 256 + dr_FR_M_EmpList("msg")) = False Then Continue For
                            uCommands(xCommId) = New Object() {dr_FR_M_EmpList("MID"), AxKQJ.InceptAnnal(&H80, 0).Clone, AxKQJ.SendDaId, 0, Select_cmd}
                        End If
                        CmdLists.Add(New Object() {uCommands, Now}, dr_FR_M_EmpList("MID").ToString)
                        DataManage.cmdNew(dr_FR_M_EmpList("MID")) = &H80
                    Catch ex As Exception
                        Dim cmd_FR_M_EmpList As New SqlCommand("UPDATE FR_M_EmpList SET AutoUp = 0, Remark = '自动更新失败!' WHERE MID = @MID AND  Card = @Card", cnn)
                        cmd_FR_M_EmpList.Parameters.AddWithValue("@MID", dr_FR_M_EmpList("MID"))
                        cmd_FR_M_EmpList.Parameters.AddWithValue("@Card", dr_FR_M_EmpList("Card").ToString)
                        cmd_FR_M_EmpList.ExecuteNonQuery()
                    End Try
                End If
            Next
            dt_FR_M_EmpList.Clear()
            dt_FR_M_EmpList.Dispose()
            da_FR_M_EmpList.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ReadDataUpdate(ByVal McuID As Integer)
        ' Settings come first, then the six tables, then cards. Because each queued batch sets
        ' cmdNew, any device already given a batch in this pass is skipped by the readers after
        ' it.
        If cnn.State <> ConnectionState.Open Then Return
        AutoUpdateMcuList()
        FR_M_Setting(McuID)
        For dIndex As Integer = 0 To 5
            FR_M_Tables(McuID, dIndex)
        Next

        FR_M_EmpList(McuID)

    End Sub

    ''' <summary>
    ''' Sends the current step of the batch for the MID given in e; cmdNew 0 means nothing is
    ''' queued. When no port is known, nothing is sent and the batch waits for the next call.
    ''' </summary>
    Public Sub McuHeartbeat(ByVal e)
        Try
            If DataManage.cmdNew(e) = 0 Then Exit Sub
            ' The low five bits of cmdNew select the step; &H82 selects step 2.
            Dim cmdId = CmdLists(e.ToString)(0)(DataManage.cmdNew(e) Mod 32)
            Dim aIpAndPort As DataManage.IpAndPort = getMcuIpPort(cmdId(0))
            If aIpAndPort.Port > 0 Then
                Socket1Thread.UdpSend(cmdId(1), aIpAndPort.Ip, aIpAndPort.Port)
                Dim aClientPort As Integer = CType(Socket1Thread.UdpS1.Client.LocalEndPoint, Net.IPEndPoint).Port
                SyncLock Socket2Thread.ClientCmdIdList
                    ' Stores {local address, local port, time sent, MID, completion SQL, end
                    ' marker}. McuAnswerCmd uses the last three and RefreshMcuList uses the time.
                    Socket2Thread.ClientCmdIdList.Add(New Object() {"127.0.0.1", aClientPort, Now, cmdId(0), cmdId(4), cmdId(3)}, MakeCmdId(cmdId(1), aIpAndPort.Ip, aIpAndPort.Port, False))
                End SyncLock
            End If

        Catch ex As Exception
            ' Any failure, such as a missing batch for this MID, resets the device so a later pass
            ' can queue it again.
            Try
                DataManage.cmdNew(e) = 0
                CmdLists.Remove(e.ToString)
            Catch ex2 As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' e(0) is the key of a sent step and e(1) its result. A non-zero result only removes the
    ''' entry, while cmdNew stays on the same step, so the next McuHeartbeat call sends that step
    ''' again.
    ''' </summary>
    Public Sub McuAnswerCmd(ByVal e)
        Try

            If e(1) = 0 Then
                Dim k As Object = Socket2Thread.ClientCmdIdList(e(0))
                ' For example, after step 0 of a settings batch, m = 1 and the end marker is 1.
                ' Since 1 > 1 is false, cmdNew becomes &H81 and step 1 is sent. At step 8 without
                ' Reboot, m = 9 > 0, so the batch ends.
                Dim m As Byte = (DataManage.cmdNew(k(3)) Mod 32) + 1
                If m > k(5) Then
                    ' State is cleared before ReadDataUpdate so this MID passes the cmdNew check
                    ' and can receive its next batch. McuHeartbeat then sends that batch's first
                    ' step, or does nothing if no batch was queued.
                    DataManage.cmdNew(k(3)) = 0
                    CmdLists.Remove(k(3).ToString)
                    ' Steps that carry no completion SQL hold an empty string, which the length
                    ' check skips.
                    If k(4).Length > 2 Then
                        Dim da_FR_M_EmpList As New SqlCommand(k(4), cnn)
                        da_FR_M_EmpList.ExecuteNonQuery()
                    End If
                    Me.ReadDataUpdate(k(3))
                Else
                    DataManage.cmdNew(k(3)) = &H80 Or m
                End If
                Me.McuHeartbeat(k(3))
            End If
        Catch ex As Exception
        End Try
        ' Kept in its own Try so the answered entry is removed even when handling the answer
        ' failed.
        Try
            SyncLock Socket2Thread.ClientCmdIdList
                Socket2Thread.ClientCmdIdList.Remove(e(0))
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub


    Private Sub AxKQJ_SendACKEvent(ByVal Send_Id As Integer, ByVal ErrId As Integer) Handles AxKQJ.SendACKEvent   '通讯控件SendId取值范围 D0H~EFH
        ' Only ErrId -2 is acted on. It is stored in SendDaId, which every step built afterwards
        ' records in its slot 2.
        If ErrId = -2 Then
            AxKQJ.SendDaId = -2
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling the timer keeps ticks from overlapping while the database is read. The 92000
        ' ms interval takes effect after the first run. Expired entries are freed before reading
        ' so their devices can be queued again in the same tick.
        Timer1.Enabled = False
        RefreshMcuList()
        ReadDataUpdate(0)
        Timer1.Interval = 92000
        Timer1.Enabled = True
    End Sub

End Class
