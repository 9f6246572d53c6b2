''' <summary>
''' Exercises the running server end to end through one ServerFixture that all tests of the "server"
''' xUnit collection share, so they run one at a time against the same form, sockets and database.
''' TestTerminal objects act as terminals on the data port and as clients on the port above it.
''' Assertions read the form, DataManage's module lists and the database through ServerFixture.Exec.
''' Form controls are read or changed only through Invoke on the form's thread, and private handlers
''' of frmKQ and SetupMcu are reached by reflection on their own forms' threads. Several tests undo
''' what they leave behind, such as a queued record or the port text, because later tests see the
''' same state.
''' </summary>
<Collection("server")>
Public Class ServerTests
    Private ReadOnly s As ServerFixture

    Public Sub New(fixture As ServerFixture)
        s = fixture
    End Sub

    ''' <summary>
    ''' Runs f on the form's thread with Control.Invoke and hands its result back, so every read of
    ''' a control happens on the thread that owns it.
    ''' </summary>
    Private Function OnForm(Of T)(f As Func(Of T)) As T
        Return s.Form.Invoke(f)
    End Function

    <Fact>
    Public Sub StartShowsTheMachineListAndServes()
        Assert.StartsWith("FR设备在线管理 v", s.Form.Text)
        Assert.True(OnForm(Function() s.Form.Visible And s.Form.Opacity = 1 And s.Form.WindowState = FormWindowState.Normal))
        Assert.True(OnForm(Function() s.Form.ListView1.Items.ContainsKey("K_5") And s.Form.ListView1.Items.ContainsKey("K_6")))
        ' AllMcuDa is indexed directly by machine number, so slot 5 is machine 5's list item.
        Assert.Equal("SN00000005", AllMcuDa(5).SubItems(AllMcuDaType.LVMcuSN).Text)
        ' The data socket listens on the fixture's port and the client socket on the next port up.
        Assert.Equal(s.Port, CType(Socket1Thread.UdpS1.Client.LocalEndPoint, IPEndPoint).Port)
        Assert.Equal(s.Port + 1, CType(Socket2Thread.UdpS2.Client.LocalEndPoint, IPEndPoint).Port)
    End Sub

    <Fact>
    Public Sub HeartbeatBringsAMachineOnlineAndUnknownOnesAreIgnored()
        Using t As New TestTerminal(s.Port), other As New TestTerminal(s.Port)
            t.Heartbeat(6, "SN00000006")
            ' Sub-item 3 is the port column; it changes to the terminal's own port only once the
            ' heartbeat has been accepted.
            WaitFor(Function() OnForm(Function() s.Form.ListView1.Items("K_6").SubItems(3).Text = t.LocalPort.ToString))
            Assert.Equal("127.0.0.1", AllMcuDa(6).SubItems(AllMcuDaType.LVMcuIp).Text)
            Assert.True(OnLineLists.Contains("6"))
            ' A wrong SN and a machine not in the list change nothing.
            other.Heartbeat(6, "SN99999999")
            other.Heartbeat(7, "SN00000007")
            ' A rejected heartbeat changes nothing, so there is no state to poll for; the fixed
            ' pause gives the server time to act before the checks.
            Threading.Thread.Sleep(1000)
            Assert.Equal(t.LocalPort.ToString, AllMcuDa(6).SubItems(AllMcuDaType.LVMcuPort).Text)
            ' Machine 7 is not in the machine table, so its slot was never filled.
            Assert.Null(AllMcuDa(7))
        End Using
    End Sub

    <Fact>
    Public Sub RecordsAreStoredShownAcknowledgedAndNotStoredTwice()
        s.Form.Invoke(New MethodInvoker(Sub() s.Form.TabControl1.SelectedIndex = 0))
        Using t As New TestTerminal(s.Port)
            Dim a As Byte() = TestTerminal.Record(123456, New Date(2026, 12, 1, 8, 30, 5), 1)
            Dim b As Byte() = TestTerminal.Record(4000000000UI, New Date(2026, 12, 1, 8, 31, 0), 2)
            ' With the packet's first address 0, the first pass stores records 0 and 1 and leaves
            ' the pointer at 1. The second pass resends both, which ExpOneNotePacket skips as at
            ' or below that pointer, yet still acknowledges because the pointer is not negative.
            For i As Integer = 1 To 2
                t.Records(5, 0, a, b)
                Dim ack As Byte() = t.Receive()
                Assert.Equal(&H4A, ack(13))
                ' Bytes 14 to 16 are expected to read 1, 0, 0 on both passes, matching the pointer
                ' 1 that is checked in nAddr below.
                Assert.Equal(New Byte() {1, 0, 0}, ack.Skip(14).Take(3).ToArray())
            Next
        End Using
        ' Two rows and not four show that the resent packet stored nothing.
        Assert.Equal(2, ServerFixture.Exec("SELECT COUNT(*) FROM FR_M_Note WHERE MID = 5"))
        Assert.Equal(1, ServerFixture.Exec("SELECT COUNT(*) FROM FR_M_Note WHERE Card = '4000000000' AND Tg = 2 AND DT = '2026-12-01 08:31:00.000'"))
        Assert.Equal(1, ServerFixture.Exec("SELECT nAddr FROM FR_M_McList WHERE MID = 5"))
        ' The newest record, card 4000000000, is expected in the first grid row and the older card
        ' 123456 in the second.
        WaitFor(Function() OnForm(Function() s.Form.DataGridView1.Rows.Count >= 2 AndAlso s.Form.DataGridView1.Rows(0).Cells("卡号").Value.ToString = "4000000000"))
        Assert.Equal("张三", OnForm(Function() s.Form.DataGridView1.Rows(1).Cells("姓名").Value))
    End Sub

    <Fact>
    Public Sub MonthlyRecordTableIsMadeFromItsTemplate()
        Using t As New TestTerminal(s.Port)
            ' Machine 6's table name carries a date suffix, so a November record goes to
            ' FR_M_Note202611. If that table is missing, error 208 makes ExpOneNotePacket build it
            ' with ExecuteSql from the template named before the "&", then insert again.
            t.Records(6, 0, TestTerminal.Record(55, New Date(2026, 11, 3, 9, 0, 0), 0))
            t.Receive()
        End Using
        Assert.Equal(1, ServerFixture.Exec("SELECT COUNT(*) FROM FR_M_Note202611 WHERE MID = 6 AND Card = '55'"))
    End Sub

    <Fact>
    Public Sub CardEnrolRequestIsAnsweredWithTheCardOrIllegal()
        Using t As New TestTerminal(s.Port)
            ' Read high byte first, the way card numbers are put together in ExpOneNotePacket,
            ' these bytes are 123456, the card of the earlier record test. The reply is expected
            ' to echo them at 16 to 19 along with a name.
            t.Send(TestTerminal.Own(&HF3, 0, 5, New Byte() {0, 1, &HE2, &H40}))
            Dim f As Byte() = t.Receive()
            Assert.Equal(&H45, f(13))
            Assert.Equal(New Byte() {0, 1, &HE2, &H40}, f.Skip(16).Take(4).ToArray())
            Assert.Contains("张三", Text.Encoding.Default.GetString(f))
            ' These bytes are 999, a card the reply is expected to mark with a different code and
            ' "-非法卡-".
            t.Send(TestTerminal.Own(&HF3, 0, 5, New Byte() {0, 0, 3, &HE7}))
            f = t.Receive()
            Assert.Equal(&H4C, f(13))
            Assert.Contains("-非法卡-", Text.Encoding.Default.GetString(f))
        End Using
    End Sub

    <Fact>
    Public Sub ClientCommandReachesTheTerminalAndItsAnswerTheClient()
        Using t As New TestTerminal(s.Port), client As New TestTerminal(s.Port + 1)
            t.Heartbeat(6, "SN00000006")
            WaitFor(Function() AllMcuDa(6).SubItems(AllMcuDaType.LVMcuPort).Text = t.LocalPort.ToString)
            Dim cmd As Byte() = FRMcuCMD.SendTextToMcu(6, "hi", 1)
            client.Send(cmd)
            Dim got As Byte() = t.Receive()
            Assert.Equal(cmd, got)
            t.Answer(got, 0)
            Dim reply As Byte() = client.Receive()
            ' The id built from the request must equal the id built from the reply, which is how
            ' an answer is paired with the command that caused it.
            Assert.Equal(FRMcuCMD.MakeCmdId(cmd, "", 0, False), FRMcuCMD.MakeCmdId(reply, "", 0, True))
            ' A machine that is not online is answered by the server with error 8.
            client.Send(FRMcuCMD.SendTextToMcu(9, "hi", 1))
            Assert.Equal(8, client.Receive()(2))
            ' The same command from another client while the first waits: the answer goes to the newer.
            Using other As New TestTerminal(s.Port + 1)
                ' The terminal takes the first client's copy and leaves it unanswered. The same
                ' command then arrives from the second client, and only the second copy is
                ' answered.
                client.Send(cmd)
                t.Receive()
                other.Send(cmd)
                t.Answer(t.Receive(), 0)
                Assert.Equal(FRMcuCMD.MakeCmdId(cmd, "", 0, False), FRMcuCMD.MakeCmdId(other.Receive(), "", 0, True))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AMachineRowThatFailsHoldsUpNoRowAfterIt()
        ' Machine numbers end at 32767: the first row fails, the second is still listed.
        ServerFixture.Exec("INSERT INTO FR_M_McList (GId, GName, MID, nAddr, SN, Del, AutoUp) VALUES (0, N'默认用户', 40000, -1, 'SN00040000', 0, 1)")
        ServerFixture.Exec("INSERT INTO FR_M_McList (GId, GName, MID, nAddr, SN, Del, AutoUp) VALUES (0, N'默认用户', 12, -1, 'SN00000012', 0, 1)")
        ' ReadDataUpdate is private, so it is found by reflection and run on SetupData's own
        ' thread with the argument 0.
        SetupData.Invoke(New MethodInvoker(Sub() GetType(SetupMcu).GetMethod("ReadDataUpdate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(SetupData, {CUShort(0)})))
        WaitFor(Function() OnForm(Function() s.Form.ListView1.Items.ContainsKey("K_12")))
        ' An AutoUp of 0 for machine 12 shows that its row was handled even though the earlier row
        ' failed.
        Assert.Equal(False, ServerFixture.Exec("SELECT AutoUp FROM FR_M_McList WHERE MID = 12") <> 0)
    End Sub

    <Fact>
    Public Sub DatabaseRowsReachTheTerminalAndTheirAnswersRunTheirSql()
        Using t As New TestTerminal(s.Port)
            t.Heartbeat(5, "SN00000005")
            Dim codes As New List(Of Byte)
            ' Frames with code &H4A are skipped unanswered. Every other frame is answered with 0
            ' and its code recorded, and the loop ends at the card frame &H45 or after 20 codes.
            Do While codes.Count < 20
                Dim f As Byte() = t.Receive()
                If f(13) = &H4A Then Continue Do
                codes.Add(f(13))
                t.Answer(f, 0)
                If f(13) = &H45 Then Exit Do
            Loop
            ' The setting row: enrol mode, four IO settings, door time, backlight, volume and time
            ' adjustment, all written; then the queued card.
            Assert.Equal(New Byte() {&H4D, &H4F, &H4F, &H4F, &H4F, &H44, &H42, &H56, &H41, &H45}, codes.ToArray())
        End Using
        ' Answered rows run their SQL on the server's side, so the queue table is polled until it
        ' empties.
        WaitFor(Function() ServerFixture.Exec("SELECT COUNT(*) FROM FR_M_Emp_T") = 0)
        Assert.Equal(False, ServerFixture.Exec("SELECT AutoUp FROM FR_M_Setting WHERE MID = 5") <> 0)
    End Sub

    <Fact>
    Public Sub DoubleClickSendsTheSelfTest()
        Using t As New TestTerminal(s.Port)
            t.Heartbeat(6, "SN00000006")
            WaitFor(Function() OnForm(Function() s.Form.ListView1.Items("K_6").SubItems(3).Text = t.LocalPort.ToString))
            s.Form.Invoke(New MethodInvoker(Sub()
                                                s.Form.ListView1.Items("K_6").Selected = True
                                                ' The handler is private and works on the selected
                                                ' item, so machine 6 is selected first and a left
                                                ' double click is passed in.
                                                GetType(frmKQ).GetMethod("ListView1_MouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.Form, {s.Form.ListView1, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
                                            End Sub))
            Dim f As Byte() = t.Receive()
            Assert.Equal(&H4A, f(13))
            ' Byte 9 is expected to carry machine 6's number.
            Assert.Equal(6, f(9))
        End Using
    End Sub

    <Fact>
    Public Sub ErrorsGoToTheDayLogFromAWorkerAndTheFormAtOnce()
        ' This is the same day file that WriteLog writes: the log folder under the start-up path,
        ' named yyyyMMdd.txt.
        Dim log As String = Path.Combine(Application.StartupPath, "log", Now.ToString("yyyyMMdd") & ".txt")
        ' AndAlso keeps ReadAllText from running, and failing, before the file exists.
        Dim logged = Function(text As String) File.Exists(log) AndAlso File.ReadAllText(log).Contains(text)
        ' The worker logs off the form's thread. WriteLog only posts the message to the form with
        ' BeginInvoke, so the worker does not wait on the form.
        Dim worker As New Threading.Thread(Sub() WriteLog("测试", "disk full"))
        worker.Start()
        WaitFor(Function() logged("disk full"))
        ' While the worker's message goes to the form, the form's thread logs too.
        s.Form.BeginInvoke(New MethodInvoker(Sub() WriteLog("测试", "no database")))
        WaitFor(Function() logged("no database"))
        ' A join within ten seconds shows the worker did not stay spinning on WriteLog's shared
        ' flag.
        Assert.True(worker.Join(10000))
        Assert.Equal("no database", OnForm(Function() s.Form.msgLabel.Text))
    End Sub
    <Fact>
    Public Sub ARecordThatCannotBeStoredIsKeptForARetryAndNotAcknowledged()
        Using t As New TestTerminal(s.Port)
            ' With a two-second timeout, a missing acknowledgement surfaces as a SocketException
            ' from Receive.
            t.Udp.Client.ReceiveTimeout = 2000
            ' Machine 8's monthly table has no template to be made from.
            t.Records(8, 0, TestTerminal.Record(66, New Date(2026, 10, 1, 9, 0, 0), 0))
            Assert.Throws(Of SocketException)(Sub() t.Receive())
            SyncLock KQNoteList
                Assert.Equal(1, KQNoteList.Count)
                ' The failed packet stays first in the queue, and addNewNote stops after two
                ' failures of the oldest packet. Removing it keeps later tests' records from being
                ' held behind it.
                KQNoteList.Remove(1)
            End SyncLock
        End Using
        ' No record was stored, so the pointer keeps its starting value.
        Assert.Equal(-1, ServerFixture.Exec("SELECT nAddr FROM FR_M_McList WHERE MID = 8"))
    End Sub

    <Fact>
    Public Sub StaleMachinesGoOfflineAndUnansweredCommandsDropTheirQueue()
        Using t As New TestTerminal(s.Port)
            t.Heartbeat(6, "SN00000006")
            WaitFor(Function() OnLineLists.Contains("6"))
        End Using
        ' Its last heartbeat more than 631 s ago.
        OnLineLists.Remove("6")
        ' The entry has the same shape UpMcuLastTime uses. It is placed first, where the oldest
        ' refresh belongs, with a time 700 s back.
        OnLineLists.Add({CUShort(6), Now.AddSeconds(-700)}, "6", 1)
        ' An old pending client command and a set cmdNew flag for machine 6, so the checks below
        ' can see both cleared.
        Dim cmd As New SetupMcu.usCmd2Packet With {.Ip = "127.0.0.1", .Port = 1, .Mid = 6, .t = Now.AddSeconds(-400), .SqlStr = "", .NextId = 0}
        UpClientCmdId("old_6", cmd)
        cmdNew(6) = 1
        SetupData.Invoke(New MethodInvoker(Sub() GetType(SetupMcu).GetMethod("RefreshMcuList", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(SetupData, Nothing)))
        Assert.False(ClientCmdIdList.Contains("old_6"))
        Assert.Equal(0, CInt(cmdNew(6)))
        Assert.False(OnLineLists.Contains("6"))
        ' Port "0" and red text are what fallMcuList gives an offline machine.
        WaitFor(Function() OnForm(Function() s.Form.ListView1.Items("K_6").SubItems(3).Text = "0" And s.Form.ListView1.Items("K_6").ForeColor = Color.Red))
    End Sub
    <Fact>
    Public Sub PortBoxTakesANumberAndLeavesOtherTextAlone()
        s.Form.Invoke(New MethodInvoker(Sub() s.Form.PortTextBox1.Text = "9000"))
        Assert.Equal("9001", OnForm(Function() s.Form.PortTextBox2.Text))
        For Each text As String In {"", "90x"}
            ' Empty or non-numeric text must leave the second box at its last value, 9001.
            s.Form.Invoke(New MethodInvoker(Sub() s.Form.PortTextBox1.Text = text))
            Assert.Equal("9001", OnForm(Function() s.Form.PortTextBox2.Text))
        Next
        ' Restores the fixture's port text for the tests that follow.
        s.Form.Invoke(New MethodInvoker(Sub() s.Form.PortTextBox1.Text = s.Port.ToString))
    End Sub

    <Fact>
    Public Sub IpConnectionTakesItsModeAndServerModeAsksForThePassword()
        Using t As New TestTerminal(s.Port)
            ' The terminal answers each command of the control (IPUp 50, HostSetup 48) where it came from.
            Dim answer = Sub(code As Byte)
                             Dim from As New IPEndPoint(IPAddress.Any, 0)
                             Dim f As Byte() = t.Udp.Receive(from)
                             Assert.Equal(code, f(13))
                             ' The reply is built from the received frame with an empty payload
                             ' and sent back to the sender's address.
                             Dim r As Byte() = FRMcuCMD.InputReply(f, New Byte() {}, 0)
                             t.Udp.Send(r, r.Length, from)
                         End Sub
            ' 连接方式 IP with the IP地址 box's "host:port,password,机号[,连接模式]".
            Dim chooseIp = Sub(text As String) s.Form.Invoke(New MethodInvoker(Sub()
                                                                                    s.Form.ComboBoxM4.Text = text
                                                                                    ' Going through -1 makes the change to index 0 raise
                                                                                    ' the selection event even when 0 was already
                                                                                    ' chosen.
                                                                                    s.Form.ComboBoxM2.SelectedIndex = -1
                                                                                    s.Form.ComboBoxM2.SelectedIndex = 0
                                                                                End Sub))
            Dim host As String = "127.0.0.1:" & t.LocalPort & ",000000,5"
            ' Written with bWrite True, so "abc" becomes the server-mode password the form checks.
            RWStr2INI("Server", "HostSetupPwd", "abc", True)
            ' 连接设置 on 参数设置.
            s.Form.Invoke(New MethodInvoker(Sub() s.Form.TabControl1.SelectedIndex = 2))
            ' Mode 2 asks for the password of the setting: another sends nothing.
            chooseIp(host & ",2")
            Assert.StartsWith("Message|服务器模式不允许更改服务器参数", Dialog(s.Form, Sub() s.Form.cmdSetMcu.PerformClick()))
            ' A wrong password must send nothing, which the short receive timeout below turns into
            ' an expected SocketException.
            Assert.Equal("input", Dialog(s.Form, Sub() Threading.Thread.Sleep(0), "88888888"))
            t.Udp.Client.ReceiveTimeout = 1500
            Assert.Throws(Of SocketException)(Sub() t.Receive())
            t.Udp.Client.ReceiveTimeout = 10000
            Assert.StartsWith("Message|服务器模式不允许更改服务器参数", Dialog(s.Form, Sub() s.Form.cmdSetMcu.PerformClick()))
            Assert.Equal("input", Dialog(s.Form, Sub() Threading.Thread.Sleep(0), "abc"))
            answer(&H50)
            answer(&H48)
            Assert.StartsWith("Message|操作完成,OK!", Dialog(s.Form, Sub() Threading.Thread.Sleep(0)))
            ' Without a mode the connection is mode 1, which asks for no password.
            chooseIp(host)
            ' BeginInvoke returns at once, so this thread can answer the two commands the click
            ' sends while the form waits for them.
            s.Form.BeginInvoke(New MethodInvoker(Sub() s.Form.cmdSetMcu.PerformClick()))
            answer(&H50)
            answer(&H48)
            Assert.StartsWith("Message|操作完成,OK!", Dialog(s.Form, Sub() Threading.Thread.Sleep(0)))
        End Using
    End Sub

    <Fact>
    Public Sub PhotosAreExportedFromEmpPictureIntoPhoto()
        Dim cn As New SqlClient.SqlConnection(sqlConnStr)
        cn.Open()
        ' Two pictures, 4 and 6 pixels wide.
        For Each w As Integer In {4, 6}
            Dim png As New MemoryStream
            Dim bmp As New Drawing.Bitmap(w, 4)
            bmp.Save(png, Drawing.Imaging.ImageFormat.Png)
            Dim cmd As New SqlClient.SqlCommand("INSERT INTO EmpPicture (EmpID, pic) VALUES (@id, @pic)", cn)
            ' The ids are "324" and "326", which are also the names of the exported files.
            cmd.Parameters.AddWithValue("@id", "32" & w)
            cmd.Parameters.AddWithValue("@pic", png.ToArray())
            cmd.ExecuteNonQuery()
        Next
        cn.Close()
        ' 重新导入相片 on 参数设置.
        s.Form.Invoke(New MethodInvoker(Sub() s.Form.TabControl1.SelectedIndex = 2))
        Assert.Equal("Message|共导出相片 2 张", Dialog(s.Form, Sub() s.Form.Button3.PerformClick()))
        For Each w As Integer In {4, 6}
            ' The Using block releases the exported file once its width has been read.
            Using photo As New Drawing.Bitmap(Path.Combine(Application.StartupPath, "Photo", "32" & w & ".jpg"))
                Assert.Equal(w, photo.Width)
            End Using
        Next
    End Sub
End Class
