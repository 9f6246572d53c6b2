' Runs a tray-resident server window that listens for devices on two consecutive UDP ports, shows
' their status and card records, and configures a single device on a second tab. frmKQ_Load reads
' settings through DataManage.RWStr2INI, loads personnel rows from SQL Server into PersonnelLists
' keyed by card number, lists machines from FR_M_McList, starts two worker threads and then opens
' the listeners. Other code pushes machine items to UpMcuList and records to ShowNewNote, which
' looks the card up in PersonnelLists and shows its photos until Timer1 clears them after 10 s.
' MessageShow pairs each red banner with its own hide thread through msgLabel.Tag. While the first
' listener is bound, a user close hides the form to the tray; Exit closes the sockets first so
' that the form really closes.
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO
Imports Newtonsoft.Json.Linq
Public Class frmKQ

    ''' <summary>
    ''' Returns the desktop window handle, which Photo_Full_Display passes to SetParent as the photo
    ''' panel's new parent.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)> _
         Private Shared Function GetDesktopWindow() As IntPtr

    End Function ' GetDesktopWindow

    ''' <summary>
    ''' Re-parents a window by handle; Photo_Full_Display uses it to lift PanelPhoto out of the form
    ''' and onto the desktop.
    ''' </summary>
    Private Declare Function SetParent Lib "user32.dll" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Integer

    '记录列表
    Dim PersonnelLists As New Collection ' 相片按人员卡号为 Collection 的 Key 储
    ''' <summary>
    ''' Configured by SetupMcuConnOption and the ComboBoxM handlers; the device buttons on the setup
    ''' tab send their commands through it.
    ''' </summary>
    Private WithEvents AxSELNERA As New AlveRel.SELNERA
    ''' <summary>
    ''' Created on first use by MessageShow and then reused; its Tag holds the token of the hide
    ''' thread that belongs to the message now showing.
    ''' </summary>
    Public WithEvents msgLabel As Label


    ''' <summary>
    ''' The picture the designer gave PictureBox1, kept at load so that Photo_Load can put it back
    ''' when no photo is shown.
    ''' </summary>
    Dim FRImg As Image
    ' 指示照片是否存在
    Dim Photo_sx As Boolean

    Public Sub New()
        InitializeComponent()
        ' FormClosed is attached here because frmKQ_FormClosed has no Handles clause.
        AddHandler Me.FormClosed, AddressOf frmKQ_FormClosed
    End Sub

#Region "端口号的读写"
    ''' <summary>
    ''' Caches the server port (PortType 0) and the forward port (PortType 1) in a static array and
    ''' keeps them in step with the Server section of the settings. A non-numeric New_Port uses the
    ''' cached value; zero or more is saved when it changed; a negative value reloads the port from
    ''' the settings, defaulting to 8788 for the server and -1 for the forward port, or to 8788 if
    ''' reading fails. The result is the port when above zero, else 0, so a stored -1 returns 0.
    ''' </summary>
    Private Function getMyPort(ByVal New_Port As Object, Optional ByVal PortType As Byte = 0) As Integer
        Dim sKeyName() As String = {"ServerPort", "ForwardPort"}
        Static sMyPort(1) As Integer
        ' Example: a blank text box is not numeric, so the cached port is kept and returned again.
        If IsNumeric(New_Port) = False Then New_Port = sMyPort(PortType)
        If New_Port >= 0 Then
            If New_Port <> sMyPort(PortType) Then
                DataManage.RWStr2INI("Server", sKeyName(PortType), New_Port.ToString, True, "")
                sMyPort(PortType) = New_Port
            End If
        Else
            Try
                sMyPort(PortType) = DataManage.RWStr2INI("Server", sKeyName(PortType), IIf(PortType = 0, "8788", "-1"), False, "")
            Catch ex As Exception
                sMyPort(PortType) = 8788
            End Try
        End If
        getMyPort = IIf(sMyPort(PortType) > 0, sMyPort(PortType), 0)
    End Function
#End Region
    '启动服务
    Private Function StartupServer() As Boolean
        ' The box value passes through getMyPort, so an edited number is saved and a blank box
        ' falls back to the cached port; the second listener takes the next port up, e.g. 8788 and
        ' 8789.
        Dim MyPort As Integer = getMyPort(PortTextBox1.Text)
        PortTextBox1.Text = MyPort.ToString
        PortTextBox2.Text = (MyPort + 1).ToString
        Try
            Socket1Thread.Udp_ReceiveTh1(PortTextBox1.Text)
        Catch ex As Exception
            GoTo L0
        End Try
        Try
            Socket2Thread.Udp_ReceiveTh2(MyPort + 1)
        Catch ex As Exception
            ' If the second listener fails, the first one is closed again, so the service does not
            ' run on one port alone.
            Socket1Thread.UdpS1.Close()
            GoTo L0
        End Try
        Me.Text = "FR设备在线管理 v" & Application.ProductVersion
        SevNotify.Icon = System.Drawing.Icon.FromHandle(New System.Drawing.Bitmap(Me.ImageList1.Images(2)).GetHicon)
        ' The failure path below returns the default False; Button1 calls this method again as a
        ' restart.
        StartupServer = True
        Exit Function
' Both failures land here: the title, tray icon and balloon show the unstarted state, and a red
' banner is displayed.
L0:
        Me.Text = "FR设备在线管理(未启动)"
        SevNotify.Icon = System.Drawing.Icon.FromHandle(New System.Drawing.Bitmap(Me.ImageList1.Images(3)).GetHicon)
        SevNotify.BalloonTipIcon = ToolTipIcon.Error
        SevNotify.BalloonTipTitle = "FR设备在线管理"
        SevNotify.BalloonTipText = "启动失败!!!"
        SevNotify.ShowBalloonTip(800)
        MessageShow("启动失败!!!")
    End Function
    ''' <summary>
    ''' The list key is "K_" plus the machine ID. A negative port (LVMcuPort) or an unreadable
    ''' item removes the machine from the list instead.
    ''' </summary>
    Public Sub UpMcuList(ByVal LVitm As ListViewItem)
        Dim McuKey As String = "K_0"
        Try
            McuKey = "K_" & LVitm.SubItems(AllMcuDaType.LVMcuId).Text
            ' A port that is not a number throws here and is logged; that item then falls through
            ' to removal below, as an item with a negative port does.
            If CInt(LVitm.SubItems(AllMcuDaType.LVMcuPort).Text) >= 0 Then
                Dim fItm As ListViewItem = Nothing
                Try
                    ' Lookup uses the "K_" key; the Try lets a failed lookup count as an absent
                    ' item.
                    fItm = Me.ListView1.Items.Item(McuKey)
                Catch ex As Exception
                End Try
                If fItm Is Nothing Then
                    ' A clone is added so that the caller's item is not itself attached to this
                    ' list.
                    fItm = LVitm.Clone
                    fItm.Name = McuKey
                    Me.ListView1.Items.Add(fItm)
                Else
                    Dim Temi As Integer
                    ' Existing items are updated in place column by column, which keeps their
                    ' position and selection; this relies on the stored item having at least as
                    ' many subitems as the incoming one.
                    For Temi = 0 To LVitm.SubItems.Count - 1
                        fItm.SubItems(Temi).Text = LVitm.SubItems(Temi).Text
                    Next
                    fItm.ImageIndex = LVitm.ImageIndex
                    fItm.BackColor = LVitm.BackColor
                    fItm.ForeColor = LVitm.ForeColor
                End If
                Exit Sub
            End If
        Catch ex As Exception
            WriteLog("机器列表刷新", ex.Message)
        End Try
        Try
            ' If the ID could not be read, McuKey is still "K_0", so the removal targets that key;
            ' a missing item is ignored.
            Me.ListView1.Items.Item(McuKey).Remove()
        Catch ex As Exception
        End Try
    End Sub
    '信息显示
    Public Sub MessageShow(ByVal msg As Object)
        ' MessageShow doubles as its own hide timer. Calls from other threads sleep 3 s and then
        ' rerun on the UI thread. The thread started at the end of this method passes the token it
        ' stored in msgLabel.Tag, so after 3 s the token matches and the label hides; if a newer
        ' message replaced the tag in the meantime, the old token no longer matches and is dropped
        ' at the Chr(1) check.
        If Me.InvokeRequired Then
            Threading.Thread.Sleep(3000)
            Dim dl As New dl_ReInvoke(AddressOf MessageShow)
            Me.Invoke(dl, msg)
            Exit Sub
        End If
        If msgLabel Is Nothing Then
            msgLabel = New Label
            Me.Controls.Add(msgLabel)
            msgLabel.TextAlign = ContentAlignment.MiddleCenter
            msgLabel.BackColor = Color.FromArgb(255, 0, 0)
            msgLabel.ForeColor = Color.FromArgb(255, 255, 255)
            msgLabel.Font = New Font(msgLabel.Font.FontFamily, 14)
        End If
        ' An empty message hides the label at once.
        If (msg = "") Or (msg = msgLabel.Tag) Then
            msgLabel.Visible = False
            Exit Sub
        End If
        ' A token that is no longer current starts with Chr(1) and does nothing, so an older timer
        ' cannot hide a newer message.
        If Mid(msg, 1, 1) = Chr(1) Then
            Exit Sub
        End If
        ' Sizing is skipped for a minimized or very short window, which keeps the last size.
        ' Example: a 600-wide form and a 10-character message give twi = 100 + 60 + 60 = 220, a
        ' width of 160 and a left of 220.
        If Me.Height > 100 And Me.WindowState <> FormWindowState.Minimized Then
            Dim twi As Integer = (Me.Width / 6) + (msg.ToString.Length * 6) + 60
            msgLabel.Width = IIf(twi > Me.Width, Me.Width, twi) - 60
            msgLabel.Left = (Me.Width - msgLabel.Width) / 2
            msgLabel.Height = Me.Height / 6
            msgLabel.Top = Me.Height / 3
        End If
        msgLabel.Text = msg
        msgLabel.Visible = True
        msgLabel.BringToFront()
        '创建
        Dim TmTh As New System.Threading.Thread(AddressOf MessageShow)
        TmTh.IsBackground = True
        msgLabel.Tag = Chr(1) & TmTh.ManagedThreadId.ToString
        TmTh.Start(msgLabel.Tag.ToString)
    End Sub

    Private Sub msgLabel_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles msgLabel.Click
        msgLabel.Visible = False
    End Sub

    '----------- Photo load
    Private Sub Photo_Full_Display()
        ' Clearing the parent first detaches the panel from the form; Photo_Load later puts it
        ' back under DataGridView1's parent.
        PanelPhoto.Parent = Nothing
        Dim hDesk As IntPtr = GetDesktopWindow()
        Dim Ret As Integer = SetParent(PanelPhoto.Handle, hDesk)
        PanelPhoto.Width = My.Computer.Screen.Bounds.Width
        PanelPhoto.Height = My.Computer.Screen.Bounds.Height
    End Sub

    ''' <summary>
    ''' Shows a photo file in PictureBox1 and records in Photo_sx whether one is shown. A shown
    ''' photo restarts Timer1 for 10 s; switching it off and on again resets the countdown, so each
    ''' new photo gets the full 10 s. An empty or missing path restores the default image, clears
    ''' both names and returns the panel to the form, but only when a file was showing, so repeated
    ''' clears do no work.
    ''' </summary>
    Private Function Photo_Load(ByVal fn As String) As Boolean
        If fn <> "" Then
            ' 文件存在
            If File.Exists(fn) Then
                PictureBox1.ImageLocation = fn
                ' With CheckBox6 checked, the panel goes full screen on the desktop.
                If CheckBox6.Checked Then Photo_Full_Display()
                Timer1.Enabled = False
                Timer1.Interval = 10000
                Timer1.Enabled = True
                Photo_sx = True
            Else
                Photo_sx = False
            End If
        Else
            Photo_sx = False
        End If
        If (Photo_sx = False) And (PictureBox1.ImageLocation IsNot Nothing) Then
            PictureBox1.ImageLocation = Nothing
            PictureBox2.ImageLocation = Nothing
            PictureBox1.Image = FRImg
            PictureBox2.Image = FRImg
            NaLabel1.Text = ""
            NaLabel2.Text = ""
            PanelPhoto.Parent = DataGridView1.Parent
        End If
        Photo_Load = Photo_sx
    End Function

    '新增记录
    Public Sub ShowNewNote(ByVal McuId As UInt16, ByVal CardNo As UInt32, ByVal dt As Date, ByVal tg As Integer)
        ' New records are shown only while the first tab is selected; at other times this view
        ' ignores them.
        If TabControl1.SelectedIndex <> 0 Then Exit Sub
        Dim sPh(1) As String
        Dim GBly As Boolean = False
        ' Rows go in at the top, so the newest record is row 0 and the trim below removes the
        ' oldest rows from the bottom.
        DataGridView1.Rows.Insert(0)
        Dim dr As DataGridViewRow = DataGridView1.Rows(0)
        Try
            ' An unknown card throws here, which leaves the personnel cells and both photo paths
            ' empty while the machine, card, time and tag cells are still filled.
            Dim xPer As Object = PersonnelLists.Item(CardNo.ToString)
            Dim rCol As Byte
            ' Fills all but the last two elements, which line up with the grid columns
            ' UpPersonnelLists built. Example: a 7-element row fills cells 0 to 4 and leaves rCol
            ' at 5, so the photos are elements 5 and 6.
            For rCol = 0 To xPer.Length - 3
                dr.Cells(rCol).Value = xPer(rCol)
            Next rCol
            sPh(0) = xPer(rCol)
            sPh(1) = xPer(rCol + 1)
        Catch ex As Exception
        End Try
        dr.Cells("机号").Value = McuId
        dr.Cells("卡号").Value = CardNo
        dr.Cells("时间").Value = dt
        dr.Cells("标记").Value = tg
        Try
            NaLabel1.Text = CType(dr.Cells("姓名").Value, String)
            NaLabel2.Text = ""
            Photo_Load(sPh(0))
            ' 存在副相片
            If File.Exists(sPh(1)) Then
                Try
                    sPh(0) = CType(dr.Cells("关系").Value, String)
                Catch ex As Exception
                    sPh(0) = ""
                End Try
                If Photo_sx = False Then
                    Photo_Load(sPh(1))
                    NaLabel1.Text &= sPh(0)
                Else
                    PictureBox2.ImageLocation = sPh(1)
                    GBly = True
                    NaLabel2.Text = NaLabel1.Text & sPh(0)
                End If
            End If
        Catch ex As Exception
        End Try
        ' 没有副照片
        If (GBly = False) And (PictureBox2.ImageLocation IsNot Nothing) Then
            PictureBox2.ImageLocation = Nothing
            SplitContainer2.Visible = False
        End If
        If NaLabel1.Text = "" Then NaLabel1.Text = "--无信息--"
        ' Called directly to redo the layout and the name font for the new content.
        PanelPhoto_Resize(Nothing, Nothing)
        ' Keeps at most 999 rows.
        Do While DataGridView1.Rows.Count > 999
            DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
        Loop
        ' Selecting row 0 and making it current keeps the newest record in view.
        DataGridView1.Rows(0).Selected = True
        DataGridView1.CurrentCell = DataGridView1.Item(0, 0)

    End Sub

    '--------- 相片尺寸 
    Private Sub PanelPhoto_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelPhoto.Resize
        ' Nothing is laid out while no photo is shown.
        If Photo_sx = False Then Exit Sub

        If PictureBox2.ImageLocation Is Nothing Then
            SplitContainer2.Visible = False
        Else
            ' With a secondary photo, the split takes half the panel width.
            SplitContainer2.Width = PanelPhoto.Width / 2
            SplitContainer2.Visible = True
        End If

        ' Scales the name font so that its line height fills Panel2: points = Panel2 height ×
        ' current points ÷ current pixel height. Example: a 60-pixel panel and a 9-point font that
        ' is 14 pixels high give Int(38.57) = 38 points.
        NaLabel1.Font = New Font("", Int(Me.SplitContainer1.Panel2.Height * NaLabel1.Font.SizeInPoints / (NaLabel1.Font.Height)))
        NaLabel2.Font = NaLabel1.Font
    End Sub
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Dim Pfm As String, Pfs As String
        Try
            ' Looks up the clicked row's card again; a missing card or row lands in the Catch,
            ' which clears both boxes.
            Dim xPer As Object = PersonnelLists.Item(DataGridView1.CurrentRow.Cells("卡号").Value.ToString)
            Pfm = xPer(xPer.Length - 2)
            Pfs = xPer(xPer.Length - 1)
            ' Only files that exist replace what is shown; the timer restart gives the chosen
            ' photos 10 s, as a new record gets.
            If File.Exists(Pfm) Then PictureBox1.ImageLocation = Pfm
            If File.Exists(Pfs) Then PictureBox2.ImageLocation = Pfs
            Timer1.Enabled = False
            Timer1.Interval = 10000
            Timer1.Enabled = True
        Catch ex As Exception
            PictureBox1.ImageLocation = Nothing
            PictureBox2.ImageLocation = Nothing
            Exit Sub
        End Try
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    '刷新机器列表
    Private Sub UpdateMcList()
        ' Rebuilds the machine list from FR_M_McList. Each item has eight visible columns but 11
        ' subitems: the IP is empty and the port is "0" at first, and subitems 8 to 10 hold the
        ' table name, the group ID and an empty value. Items are keyed "K_" plus MID, as UpMcuList
        ' expects.
        Dim MyConn As New SqlClient.SqlConnection
        With Me.ListView1
            .Clear()
            .View = View.Details
            .GridLines = True
            .FullRowSelect = True
            .Columns.Add("分组", 180)
            .Columns.Add("机号", 50)
            .Columns.Add("机器IP", 120)
            .Columns.Add("端口", 50)
            .Columns.Add("指针", 60)
            .Columns.Add("时间", 150)
            .Columns.Add("SN码", 90)
            .Columns.Add("位置", 180)
        End With
        ' When the connection cannot open, the method returns with the columns set but no rows.
        If Not OpenMsSqlConn(MyConn) Then Exit Sub
        ' Errors while reading the table go to L0; from the loop on, they go to L1.
        On Error GoTo L0
        Dim MyDa As New SqlClient.SqlDataAdapter("SELECT GId,GName,MID,nAddr,DT,SN,Place,TableName FROM FR_M_McList WHERE (Del = 0) ORDER BY Gid,MID", MyConn)
        Dim dt As New DataTable
        MyDa.Fill(dt)
        On Error GoTo L1
        Dim ro As DataRow
        For Each ro In dt.Rows
            Dim Tems(10) As String
            Tems(0) = ro("GName").ToString
            Tems(1) = ro("MID").ToString
            Tems(2) = ""
            Tems(3) = "0"
            Tems(4) = ro("nAddr").ToString
            Tems(5) = ro("DT").ToString
            Tems(6) = ro("SN").ToString
            Tems(7) = ro("Place").ToString
            Tems(8) = ro("TableName").ToString
            Tems(9) = ro("GId").ToString
            Tems(10) = ""

            ' Every machine starts with image 4 and red text, the look that UpMcuList replaces
            ' when it receives an item with the same key.
            Dim itmx As New ListViewItem(Tems, 4)
            itmx.Name = "K_" & ro("MID").ToString
            itmx.ForeColor = Color.Red
            Me.ListView1.Items.Add(itmx)
            ' A separate clone goes to DataManage.AllMcuDa under the machine ID, so that copy and
            ' the displayed item change independently.
            DataManage.AllMcuDa(ro("MID")) = itmx.Clone
        Next
        dt.Clear()
        dt = Nothing
        GoTo L2
L0:     '没有数据表
        ' On a read error the user may create the tables through ExecuteSql("mcu"), and Resume
        ' then retries the statement that failed; answering No skips to closing the connection.
        If MsgBox(Err.Description & vbCrLf & vbCrLf & "是否创建新的服务器数据表到当前数据库中?", vbYesNo Or vbCritical Or vbQuestion, "ERROR") = MsgBoxResult.Yes Then
            ExecuteSql("mcu", Nothing)
            Resume
        End If
        GoTo L2
L1:     ' 添加列表失败
        ' A row that cannot be added stops the loop; the rows added so far stay in the list.
        MessageShow(Err.Description)
L2:     ' 正常完成
        CloseSqlConn(MyConn, True)
    End Sub
    ' 是否是 FRKQ的机器
    Private Function isCALVONIA() As Boolean
        ' The setting is read again on each call, so a changed value takes effect without a
        ' restart.
        Static DefaultDB As String
        DefaultDB = DataManage.RWStr2INI("Option", "DefaultDB", "", False, "")
        isCALVONIA = (DefaultDB.Length > 0)
    End Function
    '更新人员列表
    Private Sub UpPersonnelLists()
        Dim conn1 As New SqlClient.SqlConnection
        If Not OpenMsSqlConn(conn1) Then Exit Sub
        Try
            Dim Pert As String = DataManage.RWStr2INI("Server", "PersonnelTable", "", False, "")

            ' With Option/DefaultDB set, the default query joins Employee and Depart, gives empty
            ' values for the two photo columns and is saved; otherwise a five-column query with no
            ' rows is used and is not saved.
            If Pert.Length < 2 Then
                If isCALVONIA() Then
                    Pert = "SELECT DeptName AS 部门, [ID] AS 编号, [Name] AS 姓名, Card AS 卡号, Post AS 职务, '' AS 相片, '' AS 副相片 FROM Employee INNER JOIN Depart ON Employee.DeptID = Depart.DeptId WHERE Card IS NOT NULL"
                    DataManage.RWStr2INI("Server", "PersonnelTable", Pert, True, "")
                Else
                    Pert = "SELECT '' AS 部门, 0 AS 编号, '' AS 姓名, '' AS 卡号, '' AS 职务 WHERE 1=0"
                End If
            End If
            Dim MyDa As New SqlClient.SqlDataAdapter(Pert, conn1)
            Static PersonnelTb As New DataTable
            PersonnelTb.Clear()
            MyDa.Fill(PersonnelTb)
            PersonnelLists.Clear()
            DataGridView1.Columns.Clear()
            Dim Cds() As String = New String() {"机号", "卡号", "时间", "标记"}
            Dim Cx As Byte
            ' The last two query columns, the photo paths, get no grid column. The four record
            ' columns are added after the query columns unless the query already has a column of
            ' that name, so no name appears twice.
            For Cx = 0 To PersonnelTb.Columns.Count - 3
                DataGridView1.Columns.Add(PersonnelTb.Columns(Cx).ColumnName, PersonnelTb.Columns(Cx).ColumnName)
                If Cds(0) = PersonnelTb.Columns(Cx).ColumnName Then Cds(0) = ""
                If Cds(1) = PersonnelTb.Columns(Cx).ColumnName Then Cds(1) = ""
                If Cds(2) = PersonnelTb.Columns(Cx).ColumnName Then Cds(2) = ""
                If Cds(3) = PersonnelTb.Columns(Cx).ColumnName Then Cds(3) = ""

            Next Cx
            For Cx = 0 To Cds.Length - 1
                If Cds(Cx).Length > 0 Then
                    DataGridView1.Columns.Add(Cds(Cx), Cds(Cx))
                End If
            Next

            ' One buffer is reused for every row, so each entry is stored as a clone; without it,
            ' every key would share the last row.
            Dim VLs(PersonnelTb.Columns.Count - 1) As Object
            For Each cls As DataRow In PersonnelTb.Rows
                For Cx = 0 To PersonnelTb.Columns.Count - 1
                    VLs(Cx) = cls(Cx)
                Next Cx
                ' Every row needs a 卡号 column; a duplicate card number makes Add throw, which ends
                ' loading at that row and shows the error, so SetTableWidth is not reached.
                PersonnelLists.Add(VLs.Clone, cls("卡号").ToString)
            Next
            PersonnelTb.Clear()
            PersonnelTb.Dispose()
            ' Restores the saved column widths once the columns have been rebuilt.
            SetTableWidth(False)
        Catch ex As Exception
            MessageShow(ex.Message)
        End Try
        CloseSqlConn(conn1, True)
    End Sub
    ''' <summary>
    ''' Saves or restores DataGridView1's column widths as a "|"-joined list in Server/OnLineTable,
    ''' e.g. "120|80|150" for three columns. The string is cached statically, so saving writes only
    ''' when a width changed. On restore, a list shorter than the column count, or an entry that is
    ''' not a number, stops at that column and keeps the widths set so far.
    ''' </summary>
    Private Sub SetTableWidth(ByVal bSave As Boolean)
        Static OnLineTable As String
        Dim i As Byte
        If OnLineTable Is Nothing Then OnLineTable = DataManage.RWStr2INI("Server", "OnLineTable", "", False, "")
        If bSave Then
            Dim sWi As String = DataGridView1.Columns.Item(0).Width
            For i = 1 To DataGridView1.Columns.Count - 1
                sWi &= "|" & DataGridView1.Columns.Item(i).Width
            Next
            If OnLineTable <> sWi Then
                OnLineTable = sWi
                DataManage.RWStr2INI("Server", "OnLineTable", sWi, True, "")
            End If
        Else
            Try
                Dim Ws() As String = OnLineTable.Split(New Char() {"|"})
                For i = 0 To DataGridView1.Columns.Count - 1
                    DataGridView1.Columns.Item(i).Width = Ws(i)
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub SevNotify_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SevNotify.MouseDoubleClick
        ' Only a left double-click reopens the window, through the same handler as the tray menu
        ' item.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Me.ToolStripMenuItemServer.PerformClick()
        SevNotify.BalloonTipIcon = ToolTipIcon.Error
    End Sub

    Private Sub ToolStripMenuItemServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemServer.Click
        ' Opacity 0 and the missing taskbar button come from starting hidden (CheckBox1 in
        ' frmKQ_Load); they are undone here before showing.
        If Me.Opacity = 0 Then
            Me.Opacity = 1
            Me.ShowInTaskbar = True
        End If
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub
    Private Sub ToolStripMenuItemExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemExit.Click
        On Error Resume Next
        ' Closing the listeners first means FormClosing finds no bound socket, so this close ends
        ' the form instead of hiding it; errors are skipped.
        Socket1Thread.UdpS1.Close()
        Socket2Thread.UdpS2.Close()
        Me.Close()
    End Sub

    Private Sub frmKQ_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' While the first listener is bound, a close by the user only hides the form to the
            ' tray. Closes for other reasons, or when this check throws, go ahead.
            If Socket1Thread.UdpS1.Client.IsBound And e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
                SevNotify.BalloonTipTitle = ""
                SevNotify.BalloonTipText = Me.Text & " 在这里"
                SevNotify.ShowBalloonTip(800)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmKQ_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        On Error Resume Next
        ' What the form leaves undone until it closes: the tab and column widths are kept, the two
        ' worker forms are closed on their own threads, the sockets are closed, and the tray icon,
        ' which Mono's NotifyIcon does not add to components, is disposed.
        DataManage.RWStr2INI("Server", "TabSelect", TabControl1.SelectedIndex.ToString, True, "")
        SetTableWidth(True)
        If SetupData IsNot Nothing Then SetupData.BeginInvoke(New dl_Invoke(AddressOf SetupData.CloseForm))
        If DataThread IsNot Nothing Then DataThread.BeginInvoke(New dl_Invoke(AddressOf Close_DataTh))
        Socket1Thread.UdpS1.Close()
        Socket2Thread.UdpS2.Close()
        SevNotify.Dispose()
    End Sub

    Private Sub frmKQ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Mono raises Load again when ShowInTaskbar makes the form's handle anew: the start runs once.
        Static Loaded As Boolean
        If Loaded Then Exit Sub
        Loaded = True
        System.Threading.Thread.CurrentThread.Name = "主线程"

        ' The form stays hidden through start-up; the CheckBox1, CheckBox2 and ComboBoxM2 handlers
        ' test Visible, so values set below do not count as user changes.
        Me.Visible = False
        ' Makes relative paths resolve against the program directory.
        ChDir(Application.StartupPath)

        FRImg = PictureBox1.Image
        '端口初始化
        PortTextBox1.Text = getMyPort(-1, 0).ToString
        DataManage.toPort = getMyPort(-1, 1)
        TextBox1.Text = DataManage.toPort.ToString
        '人员数据表
        UpPersonnelLists()
        '刷新机器列表
        UpdateMcList()
        '连网机器选项
        SetupMcuConnOption()
        '保存数据
        Dim DataTh As New System.Threading.Thread(AddressOf DataSaveTh)
        ' The two worker threads start before StartupServer opens the listeners.
        DataTh.Start()
        '更新数据
        Dim DataTm As New System.Threading.Thread(AddressOf AutoUpdateData)
        DataTm.SetApartmentState(System.Threading.ApartmentState.STA)    '因为有GUI,所以必须设置线程模式为STA(剪贴板要求)
        DataTm.Start()
        '启动服务
        StartupServer()
        Try
            ' Restores the last tab (default 1), and CheckBoxConSetup then loads the saved
            ' options. The CheckBox3, 4 and 5 handlers have no Visible test, so a saved value that
            ' differs from the designer's also reaches Socket1Thread.locatSave, FRMcuCMD.ReplyVal
            ' and RegModeVal here.
            TabControl1.SelectedIndex = DataManage.RWStr2INI("Server", "TabSelect", "1", False, "")
            TabControl1.Tag = TabControl1.SelectedIndex
            CheckBoxConSetup()
        Catch ex As Exception
        End Try
        ' Setting the text raises TempMid_TextChanged, which sets DataManage.tempMcuId to 3.
        TempMid.Text = "3"

        ' Starting hidden uses Opacity 0, no taskbar button and a minimized window;
        ' ToolStripMenuItemServer_Click undoes these.
        If CheckBox1.Checked Then
            Me.Opacity = 0
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.Visible = True
        End If
    End Sub

    Private Sub PortTextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortTextBox1.TextChanged
        ' Text that is not a number leaves the second port as it is.
        If IsNumeric(PortTextBox1.Text) Then PortTextBox2.Text = CType(PortTextBox1.Text, Integer) + 1
    End Sub
    Private Sub TempMid_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TempMid.TextChanged
        Try
            ' Text that is not an integer stores -2.
            DataManage.tempMcuId = CInt(TempMid.Text)
        Catch ex As Exception
            DataManage.tempMcuId = -2
        End Try
    End Sub

    Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        '============== 机器自检 =========================================
        Try
            Dim dLv As ListViewItem = Me.ListView1.SelectedItems(0)
            ' A port of 0 or below, such as the "0" that UpdateMcList puts in, sends nothing; a
            ' port that is not a number throws and is ignored.
            Dim nPort As Integer = dLv.SubItems(AllMcuDaType.LVMcuPort).Text
            If nPort <= 0 Then Exit Sub
            ' Sends the TestMcu command for the selected machine ID through the first socket to
            ' that machine's IP and port.
            Socket1Thread.UdpSend(FRMcuCMD.TestMcu(dLv.SubItems(AllMcuDaType.LVMcuId).Text), dLv.SubItems(AllMcuDaType.LVMcuIp).Text, nPort)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Restarts the listeners on the port in the text box.
        MessageShow("重启中...")
        StartupServer()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        UpPersonnelLists()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Exports photos from the Server/PersonnelImage query, whose default is saved on first
        ' use; column 0 names the file and column 1 holds the image bytes. Any error, including a
        ' row whose bytes are not an image, jumps to L0, which closes the connection and logs;
        ' photos already written stay, and no count is shown.
        On Error GoTo L0
        Dim EmpPictureSQL As String = DataManage.RWStr2INI("Server", "PersonnelImage", "", False, "")
        If EmpPictureSQL.Length < 1 Then
            EmpPictureSQL = "SELECT EmpID AS 编号, pic AS 相片 FROM EmpPicture"
            DataManage.RWStr2INI("Server", "PersonnelImage", EmpPictureSQL, True, "")
        End If
        Dim MyConn As New SqlClient.SqlConnection
        If Not OpenMsSqlConn(MyConn) Then Exit Sub
        Dim MyCmd As New SqlClient.SqlCommand(EmpPictureSQL, MyConn)
        Dim MyDr As SqlClient.SqlDataReader = MyCmd.ExecuteReader
        Dim ms As IO.MemoryStream
        Dim im(0) As Byte
        Dim n As Integer = 0
        ' Photos are saved as <ID>.jpg in the Photo folder under the program directory.
        ' Built with the system's separator: Bitmap.Save hands the path to the native library as it is.
        Dim FnS As String = Path.Combine(Application.StartupPath, "Photo") & Path.DirectorySeparatorChar
        If Directory.Exists(FnS) = False Then System.IO.Directory.CreateDirectory(FnS)
        Do While MyDr.Read
            im = MyDr(1)
            ' Each photo is read from its own row's bytes.
            ms = New IO.MemoryStream(im)
            Dim nPct As Bitmap = New Bitmap(ms)
            nPct.Save(FnS & MyDr(0) & ".jpg")
            nPct.Dispose()
            nPct = Nothing
            n += 1
        Loop
        MyDr.Close()
        MyCmd.Dispose()
        CloseSqlConn(MyConn, True)
        MessageBox.Show("共导出相片 " & n & " 张", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Exit Sub
L0:
        CloseSqlConn(MyConn, True)
        WriteLog("共导出相片", Err.Description)
    End Sub


    ' ===================================== 相片
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Runs 10 s after the last photo was shown: the panel drops to half the height of the
        ' grid's container, and Photo_Load("") clears the photos.
        PanelPhoto.Height = DataGridView1.Parent.Height / 2
        Timer1.Enabled = False
        Photo_Load("")
    End Sub
    '设置选项
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' 不是起动阶段
        If Not Me.Visible Then Exit Sub
        ' Saves the option set; the Visible test above keeps start-up loading from writing it.
        CheckBoxConSetup(True)
    End Sub


    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If Not Me.Visible Then Exit Sub
        Try
            Dim regRun As Microsoft.Win32.RegistryKey
            If CheckBox2.Checked Then
                ' Registers the executable under the current user's Run key, named by its file
                ' name, so that it starts at logon; unchecking deletes that value. If the value is
                ' missing, DeleteValue throws, and the Catch then skips saving the option as well.
                regRun = My.Computer.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
                regRun.SetValue(Path.GetFileName(Application.ExecutablePath), Application.ExecutablePath)
            Else
                regRun = My.Computer.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
                regRun.DeleteValue(Path.GetFileName(Application.ExecutablePath))
            End If
            CheckBoxConSetup(True)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CheckBox3_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckStateChanged
        ' Mirrors the box into Socket1Thread.locatSave as soon as it changes.
        Socket1Thread.locatSave = CheckBox3.Checked
        CheckBoxConSetup(True)
    End Sub

    ''' <summary>
    ''' Keeps the five option boxes in Server/CkValList as "1"/"0" flags, e.g. "1,0,0,1,0" for boxes
    ''' 1 and 4 checked; CInt(True) is -1, and And 1 turns it into 1. The setting is read once, with
    ''' default "0,0,0,1,0", and later reads reapply the cached string. Writing is skipped before
    ''' the first read and when nothing changed. On Error Resume Next skips any box whose entry is
    ''' missing.
    ''' </summary>
    Private Sub CheckBoxConSetup(Optional ByVal bWrite As Boolean = False)
        On Error Resume Next
        Static CkValList As String
        Dim MyCkVal As String = (CInt(CheckBox1.Checked) And 1) & "," & (CInt(CheckBox2.Checked) And 1) & "," & (CInt(CheckBox3.Checked) And 1) & "," & (CInt(CheckBox4.Checked) And 1) & "," & (CInt(CheckBox5.Checked) And 1)
        Dim CkVal() As String
        If bWrite Then
            If CkValList Is Nothing Then Exit Sub
            If CkValList = MyCkVal Then Exit Sub
            DataManage.RWStr2INI("Server", "CkValList", MyCkVal, True, "")
            CkValList = MyCkVal
        Else
            If CkValList Is Nothing Then
                CkValList = DataManage.RWStr2INI("Server", "CkValList", "0,0,0,1,0", False, "")
            End If
            CkVal = CkValList.Split(",")

            ' "1" and "0" convert to True and False.
            CheckBox1.Checked = CkVal(0)
            CheckBox2.Checked = CkVal(1)
            CheckBox3.Checked = CkVal(2)
            CheckBox4.Checked = CkVal(3)
            CheckBox5.Checked = CkVal(4)
        End If
    End Sub
    Private Sub setRegVal()
        ' 251 is 255 minus 4, so the Else clears only the bit of value 4 that either box sets.
        If CheckBox4.Checked Or CheckBox5.Checked Then FRMcuCMD.ReplyVal = FRMcuCMD.ReplyVal Or 4 Else FRMcuCMD.ReplyVal = FRMcuCMD.ReplyVal And 251 ' 返回名单信息
        ' RegModeVal is 17 with CheckBox5 checked and 0 otherwise.
        FRMcuCMD.RegModeVal = IIf(CheckBox5.Checked, 17, 0)
    End Sub
    Private Sub CheckBox4_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckStateChanged

        ' Boxes 4 and 5 exclude each other; unchecking the other box raises its handler too, which
        ' runs setRegVal and the save again.
        If CheckBox4.Checked And CheckBox5.Checked Then CheckBox5.Checked = False
        setRegVal()
        CheckBoxConSetup(True)
    End Sub

    Private Sub CheckBox5_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckStateChanged

        If CheckBox4.Checked And CheckBox5.Checked Then CheckBox4.Checked = False
        setRegVal()
        CheckBoxConSetup(True)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

    End Sub
    '设置连连网机器选项-----------------------------------------
    Private Sub SetupMcuConnOption()
        ' Index 0 is IP and index n is COMn for n from 1 to 32, so ComboBoxM2_SelectedIndexChanged
        ' uses the index directly as the port number.
        ComboBoxM2.Items.Add("IP")
        Dim xCo As Byte
        For xCo = 1 To 32
            ComboBoxM2.Items.Add("COM" & xCo.ToString)
        Next
        ' These are set while the form is still hidden, so ComboBoxM2's handler returns early;
        ' ComboBoxM3's handler has no such test and applies its text to CommSettings.
        ComboBoxM2.SelectedIndex = 1
        ComboBoxM3.SelectedIndex = 3
        AxSELNERA.RemoteHost = ""
    End Sub
    Private Sub ComboBoxM2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxM2.SelectedIndexChanged
        ' Errors, such as a missing field in the IP text, skip single statements and leave those
        ' settings as they were.
        On Error Resume Next
        If Not Me.Visible Then Exit Sub
        If ComboBoxM2.SelectedIndex > 0 Then
            AxSELNERA.CommPort = ComboBoxM2.SelectedIndex
            ComboBoxM3.BringToFront()
            LabelM3.Text = "波特率"
        ElseIf ComboBoxM2.SelectedIndex = 0 Then
            ComboBoxM4.BringToFront()
            LabelM3.Text = "IP地址"
            Static sRolLoc As String
            Dim sTemp As String = ""
            If sRolLoc = "" Then sRolLoc = AxSELNERA.RemoteHost
            Dim Temps() As String
            ' Text in ComboBoxM4 shorter than 6 characters brings up a prompt, prefilled with the
            ' last accepted string, in the form host:port,password,machine number,mode. Example:
            ' host:9000,abcdef,5,2 gives mode 2, the six-character password, machine 5, port 9000
            ' and the host.
            If ComboBoxM4.Text.Length < 6 And Me.Visible Then sTemp = InputBox("RemoteHostIP:(192.168.1.3:8788,000000,[机号],[连接模式0-3])", "IP", sRolLoc) Else sTemp = ComboBoxM4.Text
            If sTemp.Length > 6 Then
                If ComboBoxM4.Text <> sTemp Then ComboBoxM4.Text = sTemp
                Temps = Split(sTemp, ",")
                ' Fewer than four fields set mode 1; a fourth field outside 0 to 3 leaves the mode
                ' unchanged.
                If Temps.Length >= 4 Then
                    If IsNumeric(Temps(3)) Then
                        If Temps(3) >= 0 And Temps(3) <= 3 Then AxSELNERA.ConnectMode = Int(Temps(3))
                    End If
                Else
                    AxSELNERA.ConnectMode = 1
                End If
                If Temps.Length >= 1 Then If Temps(1).Length = 6 Then AxSELNERA.ConnectPwd = Temps(1)
                If Temps.Length >= 2 Then If IsNumeric(Temps(2)) Then If Temps(2) > 0 Then ComboBoxM1.Text = Int(Temps(2)).ToString
                Temps = Split(Temps(0), ":")
                If Temps.Length >= 1 Then
                    If IsNumeric(Temps(1)) Then AxSELNERA.RemotePort = Int(Temps(1))
                End If
                AxSELNERA.RemoteHost = Temps(0)
                ' InputDelay becomes 3600 for IP; it is set to 0 only when nothing is selected
                ' (index -1).
                AxSELNERA.InputDelay = 3600
                sRolLoc = sTemp
            Else
                ' Text of 6 characters or fewer, including a cancelled prompt, reverts the
                ' selection: Tag holds the last CommPort, and port n is index n.
                ComboBoxM2.SelectedIndex = ComboBoxM2.Tag
            End If
        Else
            AxSELNERA.InputDelay = 0
        End If
        ' A serial port connects in mode 0; over IP the mode taken above stands.
        If ComboBoxM2.SelectedIndex > 0 Then AxSELNERA.ConnectMode = 0
        ' Recording CommPort here is what lets the revert above return to the last serial port.
        ComboBoxM2.Tag = AxSELNERA.CommPort
    End Sub
    Private Sub ComboBoxM3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxM3.SelectedIndexChanged
        On Error Resume Next
        AxSELNERA.CommSettings = ComboBoxM3.Text
    End Sub
    Private Sub CheckBoxM1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxM1.CheckedChanged
        ' With CheckBoxM1 checked, ComboBoxM5 is locked to an all-zero address and its previous
        ' text is kept in Tag. Unchecking restores that text if it is longer than 5 characters;
        ' otherwise both boxes are derived from RemoteHost up to its last dot: for a.b.c.7,
        ' ComboBoxM5 gets a.b.c.3 and ComboBoxM6 gets a.b.c.1.
        ComboBoxM5.Enabled = Not CheckBoxM1.Checked
        Dim mTm As String
        If ComboBoxM5.Enabled = False Then
            ComboBoxM5.Tag = ComboBoxM5.Text
            ComboBoxM5.Text = "0.0.0.0"
        ElseIf ComboBoxM5.Tag.ToString.Length > 5 Then
            ComboBoxM5.Text = ComboBoxM5.Tag
        Else
            mTm = Mid(AxSELNERA.RemoteHost, 1, InStrRev(AxSELNERA.RemoteHost, "."))
            ComboBoxM5.Text = mTm & "3"
            ComboBoxM6.Text = mTm & "1"

        End If
    End Sub
    Private Sub ComboBoxM4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxM4.LostFocus
        On Error Resume Next
        ' If the assigned value did not hold, the box is reset to what RemoteHost kept, so the two
        ' stay equal.
        If AxSELNERA.RemoteHost <> ComboBoxM4.Text Then AxSELNERA.RemoteHost = ComboBoxM4.Text
        If AxSELNERA.RemoteHost <> ComboBoxM4.Text Then ComboBoxM4.Text = AxSELNERA.RemoteHost
    End Sub
    Private Sub cmdMcuTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMcuTest.Click
        Dim sRet As String = ""
        Try
            ' A non-empty reply means success. With machine number 0, the number is taken from the
            ' 3 characters after "ID:", e.g. "ID:012" gives 12.
            sRet = AxSELNERA.TestKQJ(Int(ComboBoxM1.Text))
            If sRet <> "" Then
                MsgBox(cmdMcuTest.Text & " OK!", MsgBoxStyle.Information, "Message")
                If Int(ComboBoxM1.Text) = 0 Then ComboBoxM1.Text = Int(Mid(sRet, InStr(sRet, "ID:") + 3, 3))
            Else
                MsgBox(AxSELNERA.get_GetErrMessage(AxSELNERA.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")

        End Try
    End Sub
    Private Sub cmdResetM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetM.Click
        Try
            ' Success shows nothing; only a failure reports the device's error text.
            If AxSELNERA.S_RESET(Int(ComboBoxM1.Text)) Then

            Else
                MsgBox(AxSELNERA.get_GetErrMessage(AxSELNERA.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub
    Private Sub cmdInitM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInitM.Click
        Try
            If AxSELNERA.InitMachine(Int(ComboBoxM1.Text), AlveRel.MCUInitType.mInitValA) Then
                MsgBox("操作完成,OK!", MsgBoxStyle.Information, "Message")
            Else
                MsgBox(AxSELNERA.get_GetErrMessage(AxSELNERA.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub
    Private Sub cmdSetMcu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetMcu.Click
        ' Connect modes other than 0 and 1 need a confirmation, whose default is No, and then the
        ' password.
        If AxSELNERA.ConnectMode <> 0 And AxSELNERA.ConnectMode <> 1 Then
            If MessageBox.Show("服务器模式不允许更改服务器参数" & vbCrLf & "注意:更改服务器参后机器可能再也无法连接!" & vbCrLf & "是否继续要更改???", "Message", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> MsgBoxResult.Yes Then Exit Sub
            Dim InpS As String = InputBox("请输入密码" & vbCrLf & "注意:更改服务器参后机器可能再也无法连接!", "输入")
            ' The password is the setting HostSetupPwd; without it nothing is accepted.
            If InpS = "" Or InpS <> DataManage.RWStr2INI("Server", "HostSetupPwd") Then Exit Sub
        End If
        Try
            Dim sUip As String = ComboBoxM5.Text
            Dim bRet As Boolean

            ' HostSetup runs only after IPUp succeeded; a failure in either one shows the device's
            ' error text.
            bRet = AxSELNERA.IPUp(Int(ComboBoxM1.Text), sUip, 0, ComboBoxM7.Text)
            If bRet Then bRet = AxSELNERA.HostSetup(Int(ComboBoxM1.Text), ComboBoxM6.Text, ComboBoxM9.Text, ComboBoxM8.Text)
            If bRet Then
                MsgBox("操作完成,OK!" & vbCrLf & "重启后生效!", MsgBoxStyle.Information, "Message")
            Else
                MsgBox(AxSELNERA.get_GetErrMessage(AxSELNERA.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub
    Private Sub cmdMcuEnroll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMcuEnroll.Click
        ' Enrols the connected machine: reads its serial number and picks a machine ID from
        ' FR_M_McList2. The query returns IDs with no FR_M_McList entry or with this serial;
        ' sorting SN descending puts a matching serial ahead of the NULL ones, so an already
        ' registered machine is found first, and otherwise the lowest free ID is chosen.
        Dim MyConn As New SqlClient.SqlConnection
        If Not OpenMsSqlConn(MyConn) Then Exit Sub
        Dim MyDa As New SqlClient.SqlDataAdapter("", MyConn)
        Dim dt As New DataTable
        Dim mid As Integer
        Dim ReplaceMK As Boolean = False
        Try
            Dim msn As String = ""
            msn = AxSELNERA.MCU_SN(Int(ComboBoxM1.Text), "0")
            ' Only a 10-character serial number is accepted. Anything else ends enrolment
            ' silently, closing the connection below.
            If Len(msn) <> 10 Then Exit Try
            MyDa.SelectCommand.CommandText = "SELECT TOP 1 FR_M_McList2.MID,FR_M_McList.SN,FR_M_McList2.GId FROM FR_M_McList2 LEFT JOIN FR_M_McList ON FR_M_McList2.MID=FR_M_McList.MID WHERE FR_M_McList.SN IS NULL OR FR_M_McList.SN = @SN ORDER BY FR_M_McList.SN DESC,FR_M_McList2.MID"
            MyDa.SelectCommand.Parameters.AddWithValue("@SN", msn)
            MyDa.Fill(dt)
            ' No rows leaves mid at 0, and declining the re-register prompt sets -1; both fail the
            ' mid > 3 test, so IDs of 3 and below are not assigned here.
            If dt.Rows.Count > 0 Then
                If IsDBNull(dt.Rows(0).Item(1)) Then
                    mid = dt.Rows(0).Item(0)
                Else
                    If MessageBox.Show("当前机器已注册过，是否继续添加？" & vbCrLf & dt.Rows(0).Item(2), "Message", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        mid = dt.Rows(0).Item(0)
                        ReplaceMK = True
                    Else
                        mid = -1
                    End If
                End If
            End If
            If mid > 3 Then
                Dim MyCmd As New SqlClient.SqlCommand("", MyConn)
                ' A re-registration keeps the machine's sdt and edt, while a new one sets them to
                ' now and to 365 days later; both reset GId and Tel.
                If ReplaceMK Then
                    MyCmd.CommandText = "UPDATE FR_M_McList2 SET GId=0,Tel='' WHERE MID=" & mid
                Else
                    MyCmd.CommandText = "UPDATE FR_M_McList2 SET sdt=getdate(),edt=dateadd(day,365,getdate()),GId=0,Tel='' WHERE MID=" & mid
                End If
                Dim iRet As Integer = MyCmd.ExecuteNonQuery
                ' With Option/DefaultDB set, the table name column gets the literal
                ' 'Notedeal&yyyyMM', otherwise NULL.
                Dim TbNm As String = IIf(isCALVONIA(), "'Notedeal&yyyyMM'", "NULL")
                MyCmd.CommandText = "INSERT INTO FR_M_McList (GId,MID,SN,GName,TableName,dt) VALUES (0," & mid & ",@SN,'默认用户'," & TbNm & ",getdate())"
                MyCmd.Parameters.AddWithValue("@SN", msn)
                ' A failed insert is swallowed, so the OK message then rests on the update's row
                ' count alone.
                Try
                    iRet += MyCmd.ExecuteNonQuery
                Catch ex As Exception

                End Try
                ' If the machine answers under a different number, it is renumbered to the chosen
                ' ID, and reset only if the renumbering succeeded.
                If Int(ComboBoxM1.Text) <> mid Then
                    If AxSELNERA.IDUp(Int(ComboBoxM1.Text), mid) Then AxSELNERA.S_RESET(Int(ComboBoxM1.Text))
                End If

                If iRet > 0 Then MessageBox.Show("OK", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached after success, after the early Exit Try and after errors alike, so the
        ' connection opened above is closed in each case.
        dt.Clear()
        MyDa.Dispose()
        CloseSqlConn(MyConn, True)
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Enter commits the forward port just as leaving the box does.
        If e.KeyValue = Keys.Return Then TextBox1_LostFocus(sender, Nothing)
    End Sub
    Private Sub TextBox1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        ' Text that is not a number keeps the cached port, and a negative number reloads the saved
        ' one, e.g. "-5" brings back the stored port, or 0 if that is not above zero. The box is
        ' then rewritten to the resulting value.
        DataManage.toPort = getMyPort(TextBox1.Text, 1)
        If TextBox1.Text <> DataManage.toPort.ToString Then TextBox1.Text = DataManage.toPort.ToString
    End Sub

End Class
