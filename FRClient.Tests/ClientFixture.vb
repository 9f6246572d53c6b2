''' <summary>
''' FRClient as it runs: the SQL Server stand-in on a free port with the tables of mcu.sql, user
''' admin (machines 5 and 6 are admin's, 9 another user's), Config.ini in the program's start
''' folder (GPRS机器 unticked, 本机IP 192.168.1.9), a terminal on the UDP address of serial port
''' COM1 (SELNERA_COM1), and the Client form on its own UI thread.
''' </summary>
Public Class ClientFixture
    Implements IDisposable

    ''' <summary>
    ''' Set on the UI thread by the thread started below and read from the test thread, so every use
    ''' of its controls goes through OnForm and runs on the thread that created them.
    ''' </summary>
    Friend Form As Client
    Public StartTab As Integer
    Public ReadOnly Terminal As New FakeTerminal()
    Private ReadOnly sql As Process
    Private ReadOnly ui As Threading.Thread

    Public Sub New()
        Dim conn As String = Nothing
        sql = StartSqlStandIn(conn)
        ' mcu.sql runs batch by batch. Split cuts at each GO followed by CRLF, and blank pieces,
        ' such as the one after the last GO, are skipped. A file with bare LF line ends would go
        ' as one batch.
        For Each q As String In Split(File.ReadAllText(Path.Combine(RepoRoot(), "IxriMex/mcu.sql")), "GO" & vbCrLf)
            If q.Trim.Length > 0 Then ExecSql(conn, q)
        Next
        ' admin logs in with 1234. Machine 5 and card 111 are admin's, while machine 9 and card
        ' 999 belong to another user, so tests can check that only admin's rows appear.
        ExecSql(conn, "INSERT INTO FR_M_User (UserName, Pwd) VALUES ('admin', '1234')")
        ExecSql(conn, "INSERT INTO FR_M_McList (MID, SN, UserName) VALUES (5, 'SN00000005', 'admin')")
        ExecSql(conn, "INSERT INTO FR_M_McList (MID, SN, UserName) VALUES (9, 'SN00000009', 'other')")
        ExecSql(conn, "INSERT INTO FR_M_EmpList (MID, Card, Name) VALUES (5, '111', N'张三')")
        ExecSql(conn, "INSERT INTO FR_M_EmpList (MID, Card, Name) VALUES (9, '999', N'外人')")
        File.Delete(Path.Combine(Application.StartupPath, "Config.ini"))
        RWStr2INI("Server", "DatabaseConnection", conn, True)
        ' The password is written as text. UserDataLoad keeps a value that does not decrypt, so
        ' TextBox2 still reads 1234.
        RWStr2INI("Server", "CUserName", "admin:1234", True)
        ' Nine fields in the order UserDataLoad reads them: ComboBox1 to ComboBox8, then
        ' CheckBox1, here False.
        RWStr2INI("Temp", "userda1", "7,1,9600,192.168.1.9,000000,0.0.0.0,8788,0.0.0.0,False", True)
        ' Set before the UI thread starts. It points COM1 at the FakeTerminal's loopback port.
        Environment.SetEnvironmentVariable("SELNERA_COM1", "127.0.0.1:" & Terminal.Port)
        ' The form is created on this thread and runs its message loop here, which is what lets
        ' the test thread Invoke it. WinForms needs STA, and a background thread does not keep the
        ' test process alive.
        ui = New Threading.Thread(Sub()
                                      Form = New Client
                                      Application.Run(Form)
                                  End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ' Invoke needs a created handle, and the tests assume an open connection, so both are
        ' waited for.
        WaitFor(Function() Form IsNot Nothing AndAlso Form.IsHandleCreated AndAlso cnn IsNot Nothing AndAlso cnn.State = ConnectionState.Open)
        ' Client_Load hides the form while it loads and shows it at its end.
        WaitFor(Function() OnForm(Function() Form.Visible))
        StartTab = OnForm(Function() Form.TabControl1.SelectedIndex)
    End Sub

    Public Function Exec(q As String) As Object
        Return ExecSql(sqlConnStr, q)
    End Function

    ''' <summary>
    ''' Invoke runs the function on the UI thread and blocks until it returns. An exception thrown
    ''' there reaches the caller, and the Object result is converted to T.
    ''' </summary>
    Public Function OnForm(Of T)(f As Func(Of T)) As T
        Return Form.Invoke(f)
    End Function

    Public Sub OnForm(a As Action)
        Form.Invoke(a)
    End Sub

    Public Function Dialog(act As Action, Optional input As String = Nothing) As String
        Return TestSupport.Dialog(Form, act, input)
    End Function

    ''' <summary>
    ''' Closing the form runs Client_FormClosed, which saves the settings, and the UI thread then
    ''' gets up to 10 s to end. One Try covers every step, so the first step that throws skips the
    ''' rest.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            OnForm(Sub() Form.Close())
            ui.Join(10000)
            Terminal.Dispose()
            sql.Kill()
            File.Delete(Path.Combine(Application.StartupPath, "Config.ini"))
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>A terminal on loopback: answers each command frame (F6, FRMcuCMD.InputReply's layout).</summary>
Public Class FakeTerminal
    Implements IDisposable

    Public ReadOnly Udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
    ''' <summary>
    ''' Holds byte 13 of each frame received, in arrival order, and records it even while Silent.
    ''' The receive thread adds under SyncLock, so readers lock it too.
    ''' </summary>
    Public ReadOnly Codes As New List(Of Byte)
    Public Silent As Boolean
    Public Data As Byte() = Text.Encoding.ASCII.GetBytes("ID:007 SN:SN00000007")

    Public Sub New()
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              Do
                                                  Dim from As New IPEndPoint(IPAddress.Any, 0)
                                                  ' Blocks until a frame arrives. Close in Dispose
                                                  ' makes it throw, and the empty Catch ends the
                                                  ' thread. A frame shorter than 14 bytes throws too,
                                                  ' after which nothing is answered.
                                                  Dim f As Byte() = Udp.Receive(from)
                                                  SyncLock Codes
                                                      Codes.Add(f(13))
                                                  End SyncLock
                                                  If Silent Then Continue Do
                                                  ' Reply length is frame byte 11, but at least 8.
                                                  ' With 5 there the reply is 8 bytes with no room for
                                                  ' Data; with 30 it is 30 bytes, taking all 20 bytes
                                                  ' of the default Data.
                                                  Dim r(Math.Max(8, CInt(f(11))) - 1) As Byte
                                                  r(0) = &HF6
                                                  ' Frame bytes 9 to 13 become reply bytes 1 to 5, and
                                                  ' then reply byte 2 is set to 0.
                                                  Array.Copy(f, 9, r, 1, 5)
                                                  r(2) = 0
                                                  Array.Copy(Data, 0, r, 6, Math.Min(Data.Length, r.Length - 8))
                                                  ' The checksum fills the last two bytes, low byte
                                                  ' first: a result of 4660 gives 52, then 18.
                                                  Dim crc As Integer = AlveRel.SELNERAControl.CRC16(r, 0, r.Length - 3)
                                                  r(r.Length - 2) = crc Mod 256
                                                  r(r.Length - 1) = crc \ 256
                                                  Udp.Send(r, r.Length, from)
                                              Loop
                                          Catch ex As Exception
                                          End Try
                                      End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(Udp.Client.LocalEndPoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Udp.Close()
    End Sub
End Class

''' <summary>
''' xUnit gives every class marked Collection("client") one shared ClientFixture, made before the
''' first test and disposed after the last, and runs the collection's tests one at a time.
''' </summary>
<CollectionDefinition("client")>
Public Class ClientCollection
    Implements ICollectionFixture(Of ClientFixture)
End Class
