''' <summary>
''' IxriMex as it runs: the SQL Server stand-in on a free port, the tables made from mcu.sql, and
''' frmKQ on its own UI thread serving a free UDP port. Machine 5 (SN00000005) is listed; machine
''' 6 keeps its records in monthly tables; card 123456 is enrolled; a setting row waits for 5.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    Public Form As frmKQ
    Public Port As Integer
    Private ReadOnly sql As Process
    Private ReadOnly ui As Threading.Thread

    Public Sub New()
        Dim conn As String = Nothing
        sql = StartSqlStandIn(conn)
        Port = FreePort()
        ' The program keeps Config.ini, its .sql files and log/ in its start folder, which under
        ' the test host is the host's folder.
        For Each f As String In {"mcu.sql", "FR_M_Note.sql"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f), Path.Combine(Application.StartupPath, f), True)
        Next
        RWStr2INI("Server", "DatabaseConnection", conn, True)
        RWStr2INI("Server", "ServerPort", Port.ToString, True)
        ' 起动后最小化窗口 ticked: the server starts in the tray.
        RWStr2INI("Server", "CkValList", "1,0,0,1,0", True)
        ' The personnel list: names by card, the last two columns being the photo files.
        RWStr2INI("Server", "PersonnelTable", "SELECT Name AS 姓名, Card AS 卡号, '' AS 相片, '' AS 副相片 FROM FR_M_EmpList", True)
        Assert.True(ExecuteSql("mcu"))
        Exec("INSERT INTO FR_M_McList (GId, GName, MID, nAddr, SN, Del, AutoUp) VALUES (0, N'默认用户', 5, -1, 'SN00000005', 0, 0)")
        Exec("INSERT INTO FR_M_McList (GId, GName, MID, nAddr, SN, TableName, Del, AutoUp) VALUES (0, N'默认用户', 6, -1, 'SN00000006', 'FR_M_Note&yyyyMM', 0, 0)")
        Exec("INSERT INTO FR_M_McList (GId, GName, MID, nAddr, SN, TableName, Del, AutoUp) VALUES (0, N'默认用户', 8, -1, 'SN00000008', 'NoTemplate&yyyyMM', 0, 0)")
        Exec("INSERT INTO FR_M_EmpList (MID, Card, Name) VALUES (5, '123456', N'张三')")
        Exec("INSERT INTO FR_M_Emp_0 (MID, Card, UpType, Da) VALUES (0, '0000123456', 1, N'张三')")
        Exec("INSERT INTO FR_M_Setting (MID, EnrolMode, Reboot, AutoUp) VALUES (5, 8, 0, 1)")
        Exec("INSERT INTO FR_M_Emp_T (MID, Card, UpType, Da, UpDT) VALUES (5, '777', 1, N'李四', GETDATE())")
        Dim shown As New Threading.ManualResetEvent(False)
        ui = New Threading.Thread(Sub()
                                           Form = New frmKQ
                                           DataManage.MainForm = Form
                                           ' Under Mono the form's handle is made anew within and
                                           ' after frmKQ_Load; Shown comes when the last is there.
                                           AddHandler Form.Shown, Sub() shown.Set()
                                           Application.Run(Form)
                                       End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        If Not shown.WaitOne(30000) Then Throw New TimeoutException("IxriMex did not start")
        Dim until As Date = Now.AddSeconds(30)
        Do Until SetupData IsNot Nothing AndAlso SetupData.IsHandleCreated AndAlso DataThread IsNot Nothing AndAlso DataThread.IsHandleCreated AndAlso Socket1Thread.UdpS1 IsNot Nothing AndAlso Socket2Thread.UdpS2 IsNot Nothing
            If Now > until Then Throw New TimeoutException("IxriMex did not start")
            Threading.Thread.Sleep(100)
        Loop
        ' 打开服务器窗口 from the tray menu shows the window.
        Form.Invoke(New MethodInvoker(Sub() Form.ToolStripMenuItemServer.PerformClick()))
        ' The first pass of SetupMcu's timer (3 s after start) queues the waiting rows.
        Threading.Thread.Sleep(4000)
    End Sub

    Public Shared Function Exec(q As String) As Object
        Return ExecSql(sqlConnStr, q)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' 退出 from the tray menu closes the sockets and the form, which closes the worker forms.
            Form.Invoke(New MethodInvoker(Sub() Form.ToolStripMenuItemExit.PerformClick()))
            ui.Join(10000)
            sql.Kill()
            For Each f As String In {"mcu.sql", "FR_M_Note.sql", "Config.ini"}
                File.Delete(Path.Combine(Application.StartupPath, f))
            Next
            Directory.Delete(Path.Combine(Application.StartupPath, "log"), True)
            Directory.Delete(Path.Combine(Application.StartupPath, "Photo"), True)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>A terminal's side of the UDP protocol, as the layout at the top of UdpS1_Event has it.</summary>
Public Class TestTerminal
    Implements IDisposable

    Public ReadOnly Udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
    Private ReadOnly server As IPEndPoint

    Public Sub New(port As Integer)
        server = New IPEndPoint(IPAddress.Loopback, port)
        Udp.Client.ReceiveTimeout = 10000
    End Sub

    Public ReadOnly Property LocalPort As Integer
        Get
            Return CType(Udp.Client.LocalEndPoint, IPEndPoint).Port
        End Get
    End Property

    Public Shared Function Own(kind As Byte, b1 As Byte, mid As Integer, body As Byte()) As Byte()
        Dim f As New List(Of Byte) From {kind, b1, CByte(mid Mod 256), CByte(mid \ 256)}
        f.AddRange(body)
        f.AddRange({0, 0})
        Dim b As Byte() = f.ToArray()
        Dim crc As Integer = FRMcuCMD.CRC16(b, 0, b.Length - 3)
        b(b.Length - 2) = crc Mod 256
        b(b.Length - 1) = crc \ 256
        Return b
    End Function

    Public Sub Send(f As Byte())
        Udp.Send(f, f.Length, server)
    End Sub

    Public Sub Heartbeat(mid As Integer, sn As String)
        Send(Own(&HF1, 2, mid, Text.Encoding.ASCII.GetBytes(sn).Concat(New Byte() {0, 0, 0}).ToArray()))
    End Sub

    Public Shared Function Record(card As UInteger, t As Date, flag As Byte) As Byte()
        Dim bcd = Function(v As Integer) CByte((v \ 10) * 16 + v Mod 10)
        Return {CByte(card >> 24), CByte((card >> 16) And 255), CByte((card >> 8) And 255), CByte(card And 255), bcd(t.Year Mod 100), bcd(t.Month), bcd(t.Day), bcd(t.Hour), bcd(t.Minute), bcd(t.Second), flag}
    End Function

    Public Sub Records(mid As Integer, firstAddr As Integer, ParamArray recs As Byte()())
        Dim body As New List(Of Byte) From {CByte(firstAddr And 255), CByte((firstAddr >> 8) And 255), CByte(firstAddr >> 16)}
        For Each r In recs
            body.AddRange(r)
        Next
        Send(Own(&HF2, CByte(recs.Length), mid, body.ToArray()))
    End Sub

    ''' <summary>The next command frame from the server (FRMcuCMD.FormatSendData's layout).</summary>
    Public Function Receive() As Byte()
        Dim from As New IPEndPoint(IPAddress.Any, 0)
        Return Udp.Receive(from)
    End Function

    ''' <summary>Answers a command with an F6 frame, as FRMcuCMD.InputReply builds it.</summary>
    Public Sub Answer(cmd As Byte(), err As Byte)
        Send(FRMcuCMD.InputReply(cmd, New Byte() {}, err))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Udp.Close()
    End Sub
End Class

<CollectionDefinition("server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class
