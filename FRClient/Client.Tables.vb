Imports System.Data.SqlClient

Partial Friend Class Client
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckBox1 is the ninth userda1 field. Its handler at the end of the file hides ComboBox4's
    ''' address while it is ticked.
    ''' </summary>
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button

    ''' <summary>
    ''' Connects and logs in. It reads DatabaseConnection, falls back to the local server as the
    ''' Windows user and saves that fallback, opens a new connection in cnn, and then checks the
    ''' name and password boxes through UserNameLoad. It returns True only when both steps succeed.
    ''' A failed login shows a box, selects tab 9 and returns False. Any exception, a connect
    ''' timeout included, shows its message and returns False.
    ''' </summary>
    Public Function OpenDbConnect() As Boolean
        Try
            sqlConnStr = RWStr2INI("Server", "DatabaseConnection", "", False, "")
            If sqlConnStr.Length < 1 Then
                'localhost, signed in as the Windows user: no built-in login
                sqlConnStr = "Data Source=(Local);Initial Catalog=MCU;Persist Security Info=False;Integrated Security=SSPI;"
                ' Saved before Open, so the next start uses this string even if this attempt
                ' fails.
                RWStr2INI("Server", "DatabaseConnection", sqlConnStr, True, "")
            End If

            ' Cleared first, so if the constructor throws on a malformed string, cnn stays Nothing
            ' rather than keeping the previous connection.
            cnn = Nothing
            cnn = New System.Data.SqlClient.SqlConnection(sqlConnStr)
            cnn.Open()

            ' Runs only after Open succeeded, since the query needs the open connection.
            If UserNameLoad() = False Then
                MessageBox.Show("用户认证失败!", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                TabControl1.SelectedIndex = 9
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Sets username, which LoadTables filters every tab by, and colours TextBox1. The first SELECT
    ''' returns a row whenever FR_M_User holds UserAuthentication with Pwd No; in that case any name
    ''' and password pass. Otherwise name and password must match a row. Both are passed as
    ''' parameters, so quotes in them do not change the query.
    ''' </summary>
    Private Function UserNameLoad() As Boolean
        Dim da As SqlDataAdapter
        Dim dt As DataTable

        da = New SqlDataAdapter("SELECT * FROM FR_M_User WHERE UserName = N'UserAuthentication' AND Pwd = N'No' UNION " _
                                 & "SELECT * FROM FR_M_User WHERE UserName = @UserName AND Pwd = @Pwd", cnn)
        da.SelectCommand.Parameters.AddWithValue("@UserName", TextBox1.Text)
        da.SelectCommand.Parameters.AddWithValue("@Pwd", TextBox2.Text)
        dt = New DataTable
        da.Fill(dt)

        If dt.Rows.Count = 0 Then
            ' The mark ? means failure, so a user actually named ? would also get False below.
            username = "?"
            TextBox1.BackColor = Color.Red
        Else
            ' With the UserAuthentication row present, an empty TextBox1 passes and leaves
            ' username empty, and LoadTables then reads every row unfiltered.
            username = TextBox1.Text
            TextBox1.BackColor = Color.White
        End If

        dt.Clear()
        da.Dispose()

        If username <> "?" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Holds the CUserName value last read. A write is skipped when the new value equals it.
    ''' </summary>
    Dim oldCuserData As String
    ''' <summary>
    ''' With bWrite True it saves the login, the eight combo boxes and CheckBox1 to Config.ini; with
    ''' False it reads them back into the controls. On Error Resume Next turns each failing
    ''' statement into a no-op. A value without a colon leaves TextBox2 as it was, and missing
    ''' userda1 fields leave their boxes unchanged.
    ''' </summary>
    Private Sub UserDataLoad(ByVal bWrite As Boolean)

        On Error Resume Next
        Dim str As String, strAry() As String
        If bWrite Then
            ' The password is kept encrypted for this Windows user (DPAPI), not as text.
            str = TextBox1.Text & ":" & Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(TextBox2.Text), Nothing, DataProtectionScope.CurrentUser))
            If oldCuserData <> str Then RWStr2INI("Server", "CUserName", str, True, "")
        Else
            ' The default : gives an empty name and password when the key is missing.
            oldCuserData = RWStr2INI("Server", "CUserName", ":", False, "")
            strAry = Split(oldCuserData, ":")
            TextBox1.Text = strAry(0)
            TextBox2.Text = strAry(1)
            ' A password that does not decrypt, as one saved as text, stays as read.
            TextBox2.Text = System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(strAry(1)), Nothing, DataProtectionScope.CurrentUser))
        End If

        Dim str1 As String
        If bWrite Then
            str1 = ""
            For i = 1 To 8
                ' Controls.Find with True searches nested containers, so the boxes are found on
                ' any tab. A box text containing a comma would shift every later field on reading.
                str1 = str1 + Me.Controls.Find("ComboBox" + i.ToString, True)(0).Text + ","
            Next

            str1 = str1 + CheckBox1.Checked.ToString
            If old_userdata1 <> str1 Then RWStr2INI("Temp", "userda1", str1, True, "")

        Else
            ' The default's ninth field is 1, which CBool reads as True, so without the setting
            ' CheckBox1 starts ticked.
            old_userdata1 = RWStr2INI("Temp", "userda1", "3,1,9600,0.0.0.0,000000,0.0.0.0,8788,0.0.0.0,1", False, "")
            Dim strAry1() As String
            strAry1 = Split(old_userdata1, ",")
            For i = 1 To 8
                Me.Controls.Find("ComboBox" + i.ToString, True)(0).Text = strAry1(i - 1)
            Next
            CheckBox1.Checked = CBool(strAry1(8))
        End If
    End Sub

    Private Sub InitUserData()
        ComboBox2.Items.Add("IP")
        For i As Integer = 1 To 32
            ComboBox2.Items.Add(i.ToString)
        Next
        ' Index 1 selects 1 before the saved settings overwrite the box texts.
        ComboBox2.SelectedIndex = 1

        UserDataLoad(False)


    End Sub


    ''' <summary>
    ''' Gives each lookup combo column a table of numeric values with display names. The grid
    ''' matches a cell's stored value against ValueMember, so a value missing from a list cannot be
    ''' shown and raises DataError, which the empty handlers below swallow.
    ''' </summary>
    Private Sub BindListAdd()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim cbColumn As DataGridViewComboBoxColumn

        dt = New DataTable
        dt.Columns.Add("Value")
        ' Int16 values. PG0 and PG1 share this one table of 16 rows, 0 to 15.
        dt.Columns.Item(0).DataType = Type.GetType("System.Int16")
        dt.Columns.Add("Name")
        dr = dt.NewRow
        dr(0) = 0
        dr(1) = "关闭0"
        dt.Rows.Add(dr)
        For i As Int16 = 1 To 15
            dr = dt.NewRow
            dr(0) = i
            dr(1) = "权限群组" & i.ToString
            dt.Rows.Add(dr)
        Next

        PG0.ValueMember = "Value"
        PG0.DisplayMember = "Name"
        PG0.DataSource = dt

        PG1.ValueMember = "Value"
        PG1.DisplayMember = "Name"
        PG1.DataSource = dt


        'oDataGridView2
        dt = New DataTable
        dt.Columns.Add("Value")
        dt.Columns.Item(0).DataType = Type.GetType("System.Int16")
        dt.Columns.Add("Name")
        For i As Int16 = 0 To 31
            dr = dt.NewRow
            dr(0) = i
            dr(1) = "时区" & i.ToString
            dt.Rows.Add(dr)
        Next

        ' Only those columns from 2 to 8 that really are combo columns get the 32 entries. Any
        ' others in that range are left alone.
        For i As Int16 = 2 To 8
            If DataGridView2.Columns(i).GetType() Is GetType(DataGridViewComboBoxColumn) Then
                cbColumn = CType(DataGridView2.Columns(i), DataGridViewComboBoxColumn)
                cbColumn.ValueMember = "Value"
                cbColumn.DisplayMember = "Name"
                cbColumn.DataSource = dt
            End If
        Next

        dt = New DataTable
        dt.Columns.Add("Value")
        dt.Columns.Item(0).DataType = Type.GetType("System.Int16")
        dt.Columns.Add("Name")
        For i As Int16 = 0 To 11
            dr = dt.NewRow
            dr(0) = i
            dr(1) = "假日" & i.ToString
            dt.Rows.Add(dr)
        Next

        ' Columns 9 to 17 take the 12-entry list, 0 to 11, in the same way.
        For i As Int16 = 9 To 17
            If DataGridView2.Columns(i).GetType() Is GetType(DataGridViewComboBoxColumn) Then
                cbColumn = CType(DataGridView2.Columns(i), DataGridViewComboBoxColumn)
                cbColumn.ValueMember = "Value"
                cbColumn.DisplayMember = "Name"
                cbColumn.DataSource = dt
            End If
        Next

        'oDataGridView3
        dt = New DataTable
        dt.Columns.Add("Value")
        dt.Columns.Item(0).DataType = Type.GetType("System.Int16")
        dt.Columns.Add("Name")
        For i As Int16 = 0 To 31
            dr = dt.NewRow
            dr(0) = i
            dr(1) = "时段" & i.ToString
            dt.Rows.Add(dr)
        Next

        ' Runs from column 2 up to the one before the last: with 8 columns, that is 2 to 6.
        For i As Int16 = 2 To DataGridView3.Columns.Count - 2
            If DataGridView3.Columns(i).GetType() Is GetType(DataGridViewComboBoxColumn) Then
                cbColumn = CType(DataGridView3.Columns(i), DataGridViewComboBoxColumn)
                cbColumn.ValueMember = "Value"
                cbColumn.DisplayMember = "Name"
                cbColumn.DataSource = dt
            End If
        Next

        'oDataGridView5 Column(3)
        dt = New DataTable
        dt.Columns.Add("Value")
        dt.Columns.Item(0).DataType = Type.GetType("System.Int16")
        dt.Columns.Add("Name")
        dr = dt.NewRow
        dr(0) = 0
        dr(1) = "0关闭"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 1
        dr(1) = "1允许开门"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 2
        dr(1) = "2禁止开门"
        dt.Rows.Add(dr)
        ' A direct cast, unlike the checked loops above, so it throws if column 3 is not a combo
        ' column.
        cbColumn = CType(DataGridView5.Columns(3), DataGridViewComboBoxColumn)
        cbColumn.ValueMember = "Value"
        cbColumn.DisplayMember = "Name"
        cbColumn.DataSource = dt

        'oDataGridView6 Column(4)
        dt = New DataTable
        dt.Columns.Add("Value")
        dt.Columns.Item(0).DataType = Type.GetType("System.Int16")
        dt.Columns.Add("Name")
        ' The values are 0, 1, 2, 18, 34 and 50, not a consecutive run. A stored value outside
        ' them raises DataError.
        dr = dt.NewRow
        dr(0) = 0
        dr(1) = "0关闭"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 1
        dr(1) = "1单次"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 2
        dr(1) = "2多次"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 18
        dr(1) = "18置前发音"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 34
        dr(1) = "34置后发音"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 50
        dr(1) = "50只读信息"
        dt.Rows.Add(dr)
        cbColumn = CType(DataGridView6.Columns(4), DataGridViewComboBoxColumn)
        cbColumn.ValueMember = "Value"
        cbColumn.DisplayMember = "Name"
        cbColumn.DataSource = dt

        'oDataGridView7 Column(2/3)
        dt = New DataTable
        dt.Columns.Add("Value")
        ' Byte values, 0 to 6, shared by columns 2 and 3.
        dt.Columns.Item(0).DataType = Type.GetType("System.Byte")
        dt.Columns.Add("Name")
        dr = dt.NewRow
        dr(0) = 0
        dr(1) = "0关闭"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 1
        dr(1) = "1按钮开门(低)"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 2
        dr(1) = "2门磁控制(低)"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 3
        dr(1) = "3防拆控制(低)"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 4
        dr(1) = "4按钮开门(高)"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 5
        dr(1) = "5门磁控制(高)"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 6
        dr(1) = "6防拆控制(高)"
        dt.Rows.Add(dr)
        cbColumn = CType(DataGridView7.Columns(2), DataGridViewComboBoxColumn)
        cbColumn.ValueMember = "Value"
        cbColumn.DisplayMember = "Name"
        cbColumn.DataSource = dt
        cbColumn = CType(DataGridView7.Columns(3), DataGridViewComboBoxColumn)
        cbColumn.ValueMember = "Value"
        cbColumn.DisplayMember = "Name"
        cbColumn.DataSource = dt

        dt = New DataTable
        dt.Columns.Add("Value")
        ' A second Byte list, 0 to 3, shared by columns 4 and 5.
        dt.Columns.Item(0).DataType = Type.GetType("System.Byte")
        dt.Columns.Add("Name")
        dr = dt.NewRow
        dr(0) = 0
        dr(1) = "0关闭"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 1
        dr(1) = "1响铃控制输出"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 2
        dr(1) = "2门禁控制输出"
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr(0) = 3
        dr(1) = "3报警控制输出"
        dt.Rows.Add(dr)
        cbColumn = CType(DataGridView7.Columns(4), DataGridViewComboBoxColumn)
        cbColumn.ValueMember = "Value"
        cbColumn.DisplayMember = "Name"
        cbColumn.DataSource = dt
        cbColumn = CType(DataGridView7.Columns(5), DataGridViewComboBoxColumn)
        cbColumn.ValueMember = "Value"
        cbColumn.DisplayMember = "Name"
        cbColumn.DataSource = dt
    End Sub

    ''' <summary>
    ''' The grid of the tab LoadTables last worked on, found again by name on each call.
    ''' </summary>
    Private UDaGridView As DataGridView
    ''' <summary>
    ''' Loads, refreshes, saves or releases the grid of tab Idx against table UpTables(Idx). The
    ''' static arrays keep one adapter and one DataTable per tab across calls. OperationType 0 fills
    ''' a tab only the first time, 1 refills it, 2 writes its pending changes, and 4 drops its
    ''' table. On a tab not yet loaded, 1 just fills it, while 2 fills it and then saves. Every
    ''' error ends in one message box.
    ''' </summary>
    Private Sub LoadTables(ByVal Idx As Integer, Optional ByVal OperationType As Integer = 0)
        Static cDataAdapter(UpTables.Length - 1) As SqlDataAdapter
        Static uDataTable(UpTables.Length - 1) As DataTable

        Try
            ' Release comes before the connection check, so Client_FormClosed can run it whatever
            ' the connection state. A tab never loaded is skipped.
            If OperationType = 4 Then
                If Not IsNothing(uDataTable(Idx)) Then
                    uDataTable(Idx).Clear()
                    uDataTable(Idx) = Nothing
                    cDataAdapter(Idx).Dispose()

                End If

                Exit Sub
            End If

            If cnn.State = ConnectionState.Closed Then Exit Sub

            UDaGridView = TabControl1.Controls("TabPage" & (Idx + 1).ToString).Controls("DataGridView" & (Idx + 1).ToString)


            ' An empty username reads every row; otherwise the query gets a @UserName filter.
            Dim q_where As String = IIf(username.Length > 0, " WHERE UserName = @UserName", "")
            Dim cmdText As String = "SELECT "
            For i As Integer = 0 To UDaGridView.Columns.Count - 1
                cmdText += UDaGridView.Columns(i).DataPropertyName + ","
            Next
            ' Tables other than FR_M_McList are filtered through the user's MID. With grid columns
            ' MID, Card and Name on FR_M_EmpList this builds SELECT MID,Card,Name FROM
            ' FR_M_EmpList WHERE MID = (SELECT MID FROM FR_M_McList WHERE UserName = @UserName).
            If InStr(UpTables(Idx), "FR_M_McList", CompareMethod.Text) = 0 Then
                If q_where.Length > 0 Then
                    q_where = " WHERE MID = (SELECT MID FROM FR_M_McList" & q_where & ")"
                End If
            End If
            ' Left drops the comma after the last column name.
            q_where = Strings.Left(cmdText, cmdText.Length - 1) + " FROM " + UpTables(Idx) + q_where

            ' The query and @UserName are fixed when the adapter is made here, and later refills
            ' keep them. A new login therefore shows in a tab only after type 4 has released it.
            If IsNothing(uDataTable(Idx)) Then
                '构造SqlDataAdapter
                cDataAdapter(Idx) = New SqlDataAdapter(q_where, cnn)
                If username.Length > 0 Then cDataAdapter(Idx).SelectCommand.Parameters.AddWithValue("@UserName", username)

                uDataTable(Idx) = New DataTable(UpTables(Idx))
                '使用SqlDataAdapter对象的Fill方法填充缓存数据集
                cDataAdapter(Idx).Fill(uDataTable(Idx))
                '设置DataGridView控件的DataSource属性
                UDaGridView.DataSource = uDataTable(Idx)

                ' Added on the first load only.
                AddHandler UDaGridView.Paint, AddressOf DataGridView_Paint

            ElseIf OperationType = 1 Then

                ' The grid lets go of the table while it is refilled, so it shows the new rows.
                UDaGridView.DataSource = Nothing
                uDataTable(Idx).Clear()
                '更新数据集
                cDataAdapter(Idx).Fill(uDataTable(Idx))
                UDaGridView.DataSource = uDataTable(Idx)
            End If

            If OperationType = 2 Then
                '激活Update
                UDaGridView.CurrentCell = Nothing
                ' The current row's edit is ended too, so values set in code (the header box) are saved.
                Me.BindingContext(uDataTable(Idx)).EndCurrentEdit()

                ' The builder makes INSERT, UPDATE and DELETE from the adapter's SELECT, which
                ' needs the selected columns to include the table's key.
                Dim commandBuilder As New SqlCommandBuilder(cDataAdapter(Idx))
                '更新所有更改过的行
                cDataAdapter(Idx).Update(uDataTable(Idx).GetChanges)
                ' The rows written are now the table's own, so the next save writes only new changes.
                uDataTable(Idx).AcceptChanges()

                commandBuilder.Dispose()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the form. If another FRClient is running, it hands over to it and closes before any
    ''' setting is read or the database is touched. Otherwise it fills the boxes from Config.ini,
    ''' binds the lookup lists, connects and logs in, then shows the last tab. The form is shown
    ''' even when OpenDbConnect returns False.
    ''' </summary>
    Private Sub Client_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False

        Dim processRunning As System.Diagnostics.Process = RunningInstance()
        If processRunning IsNot Nothing Then
            HandleRunningInstance(processRunning)
            Me.Close()
            Exit Sub
        End If

        InitUserData()
        ' The lookup lists are bound before any tab loads, so combo cells find their lists.
        BindListAdd()

        OpenDbConnect()

        ' Selecting the last tab raises Selected, but no table loads for index 9 and above.
        TabControl1.SelectedIndex = TabControl1.TabCount - 1
        Me.Visible = True
    End Sub

    Private Sub Client_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Releases every tab's table, closes the connection and saves the settings. On Error
        ' Resume Next lets the remaining steps run when one fails, as when cnn is Nothing.
        On Error Resume Next

        Dim i As Integer = 0
        Do While i <= UpTables.Length - 1
            LoadTables(i, 4)
            i = i + 1
        Loop

        cnn.Close()
        cnn.Dispose()

        cnn = Nothing
        ' A second FRClient closes before it has read the settings: it leaves them as they are.
        If old_userdata1 IsNot Nothing Then UserDataLoad(True)

    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' 刷新 refills the current tab from the database, and unsaved edits are lost.
        LoadTables(TabControl1.SelectedIndex, 1)
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' 保存 writes the current tab's pending changes.
        LoadTables(TabControl1.SelectedIndex, 2)
    End Sub

    ''' <summary>
    ''' The empty handler keeps the grid from showing its own dialog for a value it cannot format or
    ''' parse.
    ''' </summary>
    Private Sub DataGridView1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
    End Sub

    ''' <summary>
    ''' Fills a new row when the user starts it: cells 3 to 7 get 0 and cell 8 gets 1. This handler
    ''' and the ones below all set cells by position, so adding or moving a column shifts where each
    ''' value lands.
    ''' </summary>
    Private Sub DataGridView1_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView1.DefaultValuesNeeded
        e.Row.Cells(3).Value = 0
        e.Row.Cells(4).Value = 0
        e.Row.Cells(5).Value = 0
        e.Row.Cells(6).Value = 0
        e.Row.Cells(7).Value = 0
        e.Row.Cells(8).Value = 1
    End Sub

    Private Sub DataGridView2_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView2.DataError
    End Sub

    Private Sub DataGridView2_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView2.DefaultValuesNeeded
        For i As Int16 = 2 To 16
            e.Row.Cells(i).Value = 0
        Next
        e.Row.Cells(17).Value = 1
    End Sub

    Private Sub DataGridView3_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView3.DataError
    End Sub

    Private Sub DataGridView3_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView3.DefaultValuesNeeded
        For i As Int16 = 2 To 5
            e.Row.Cells(i).Value = 0
        Next
        e.Row.Cells(6).Value = 1
    End Sub

    Private Sub DataGridView4_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView4.DataError
    End Sub

    Private Sub DataGridView4_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView4.DefaultValuesNeeded
        e.Row.Cells(2).Value = "00:00"
        e.Row.Cells(3).Value = "00:00"
        e.Row.Cells(4).Value = 1
    End Sub

    Private Sub DataGridView5_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView5.DataError
    End Sub

    Private Sub DataGridView5_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView5.DefaultValuesNeeded
        e.Row.Cells(0).Value = 0
        ' The date goes in as text in the yyyy-MM-dd form.
        e.Row.Cells(2).Value = Format(Today, "yyyy-MM-dd")
        e.Row.Cells(4).Value = 1
    End Sub

    Private Sub DataGridView6_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView6.DataError
    End Sub

    Private Sub DataGridView6_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView6.DefaultValuesNeeded
        e.Row.Cells(2).Value = "00:00"
        e.Row.Cells(3).Value = "00:00"
        e.Row.Cells(4).Value = 0
        e.Row.Cells(5).Value = 0
        e.Row.Cells(6).Value = "1111111"
        e.Row.Cells(8).Value = 1
    End Sub

    Private Sub DataGridView7_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView7.DataError
    End Sub

    Private Sub DataGridView7_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView7.DefaultValuesNeeded
        e.Row.Cells(1).Value = 8
        For i As Int16 = 2 To 9
            e.Row.Cells(i).Value = 0
        Next
        e.Row.Cells(10).Value = 1
        e.Row.Cells(11).Value = 1
    End Sub

    Private Sub DataGridView8_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView8.DataError
    End Sub

    Private Sub DataGridView8_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView8.DefaultValuesNeeded
        e.Row.Cells(2).Value = "00:00"
        e.Row.Cells(3).Value = 0
        e.Row.Cells(4).Value = "1111111"
        e.Row.Cells(5).Value = 1
    End Sub

    Private Sub DataGridView9_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView9.DataError
    End Sub

    Private Sub DataGridView9_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView9.DefaultValuesNeeded
        e.Row.Cells(3).Value = -1
        ' Now includes the time of day.
        e.Row.Cells(4).Value = Now
        e.Row.Cells(5).Value = 1
        e.Row.Cells(8).Value = 0
    End Sub

    Private Sub TabControl1_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControl1.Selected
        ' Tabs 0 to 8 load their table on first selection. Later selections do not reload it; 刷新
        ' does.
        If e.TabPageIndex < 9 Then LoadTables(e.TabPageIndex, 0)

    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton1.ButtonClick
        ' 删除: the rows of the selected cells go, and the save writes that to the database.
        Dim Idx As Integer = TabControl1.SelectedIndex
        If Idx >= UpTables.Length Then Exit Sub
        Dim dgv As DataGridView = TabControl1.Controls("TabPage" & (Idx + 1).ToString).Controls("DataGridView" & (Idx + 1).ToString)
        ' Distinct turns several selected cells in one row into a single delete, and ToArray takes
        ' the list before any row is removed. Two cells in card 222's row plus one in 333's delete
        ' two rows.
        For Each r As DataGridViewRow In dgv.SelectedCells.Cast(Of DataGridViewCell).Select(Function(c) c.OwningRow).Distinct().ToArray()
            ' The new row is skipped because it holds no stored row to delete.
            If Not r.IsNewRow Then CType(r.DataBoundItem, DataRowView).Delete()
        Next
        LoadTables(Idx, 2)
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' 全部删除: every row of the current tab goes.
        Dim Idx As Integer = TabControl1.SelectedIndex
        If Idx >= UpTables.Length Then Exit Sub
        Dim dgv As DataGridView = TabControl1.Controls("TabPage" & (Idx + 1).ToString).Controls("DataGridView" & (Idx + 1).ToString)
        Dim dt As DataTable = TryCast(dgv.DataSource, DataTable)
        ' A tab never loaded has no table and is left alone.
        If dt Is Nothing Then Exit Sub
        ' The rows are copied first, because deleting an added row removes it from Rows. Rows
        ' already deleted are skipped, since deleting them again throws.
        For Each r As DataRow In dt.Rows.Cast(Of DataRow).ToArray()
            If r.RowState <> DataRowState.Deleted Then r.Delete()
        Next
        ' The table holds only the rows the user filter loaded, so other users' rows stay in the
        ' database.
        LoadTables(Idx, 2)
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' GPRS机器: the local IP is not used, so its box shows 0.0.0.0 until unchecked.
        ComboBox4.Enabled = Not CheckBox1.Checked
        If ComboBox4.Enabled = False Then
            ComboBox4.Tag = ComboBox4.Text
            ComboBox4.Text = "0.0.0.0"
        ElseIf Len(ComboBox4.Tag) > 5 Then
            ' Only a Tag that holds an address is put back.
            ComboBox4.Text = ComboBox4.Tag
        End If
    End Sub

End Class
