''' <summary>
''' Drives the running Client form from the test thread and checks grids, message box texts,
''' Config.ini and database rows. Each test acts on the form through the fixture's OnForm. Clicks
''' that open a message box go through Dialog or BeginInvoke, because a box shown inside Invoke
''' would block the test thread. All classes of the client collection share one form, database,
''' terminal and Config.ini. For that reason several tests put back the rows, settings and terminal
''' modes they change before they end.
''' </summary>
<Collection("client")>
Public Class ClientTests
    Private ReadOnly c As ClientFixture

    ''' <summary>
    ''' xUnit passes in the collection's single fixture.
    ''' </summary>
    Public Sub New(fixture As ClientFixture)
        c = fixture
    End Sub

    ''' <summary>
    ''' Finds TabPage idx+1 and then its DataGridView idx+1 by name, the same naming LoadTables
    ''' uses, so Grid(0) is DataGridView1. When Cards calls this from the UI thread, Invoke runs it
    ''' there directly.
    ''' </summary>
    Private Function Grid(idx As Integer) As DataGridView
        Return c.OnForm(Function() CType(c.Form.TabControl1.Controls("TabPage" & (idx + 1)).Controls("DataGridView" & (idx + 1)), DataGridView))
    End Function

    Private Sub SelectTab(idx As Integer)
        c.OnForm(Sub() c.Form.TabControl1.SelectedIndex = idx)
    End Sub

    Private Function Cards() As String
        ' Returns the sorted Card values of tab 0 with the new row left out: rows 333, 111 and 444
        ' give 111,333,444, which tests compare as a whole.
        Return String.Join(",", c.OnForm(Function() Grid(0).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("Card").Value.ToString).OrderBy(Function(x) x).ToArray()))
    End Function

    ''' <summary>The list tab, reloaded by 刷新.</summary>
    Private Sub ShowTabZero()
        SelectTab(0)
        ' 刷新 refills tab 0 from the database after the selection has loaded it.
        c.OnForm(Sub() c.Form.ToolStripButton2.PerformClick())
        WaitFor(Function() Cards().Contains("111"))
    End Sub

    <Fact>
    Public Sub StartChecksTheSavedUserAndShowsTheUserTab()
        ' Client_Load ends on the last tab, index 9 here. A white TextBox1 shows that UserNameLoad
        ' found admin with the saved password.
        Assert.Equal(9, c.StartTab)
        Assert.Equal("admin", c.OnForm(Function() c.Form.TextBox1.Text))
        Assert.Equal(Color.White, c.OnForm(Function() c.Form.TextBox1.BackColor))
        ' ComboBox1 and ComboBox4 hold fields 1 and 4 of userda1 as the fixture wrote them.
        Assert.Equal("7", c.OnForm(Function() c.Form.ComboBox1.Text))
        Assert.Equal("192.168.1.9", c.OnForm(Function() c.Form.ComboBox4.Text))
        Assert.Equal(ConnectionState.Open, cnn.State)
    End Sub

    <Fact>
    Public Sub WrongUserIsRedAndRefused()
        ' A wrong password finds no row in FR_M_User. UserNameLoad then paints the name red, and
        ' OpenDbConnect shows its box and returns False.
        c.OnForm(Sub() c.Form.TextBox2.Text = "bad")
        Assert.Equal("ERROR|用户认证失败!", c.Dialog(Sub() c.Form.OpenDbConnect()))
        Assert.Equal(Color.Red, c.OnForm(Function() c.Form.TextBox1.BackColor))
        c.OnForm(Sub() c.Form.TextBox2.Text = "1234")
        Assert.True(c.OnForm(Function() c.Form.OpenDbConnect()))
        Assert.Equal(Color.White, c.OnForm(Function() c.Form.TextBox1.BackColor))
        ' Without a connection setting the local server is tried as the Windows user, and that is
        ' what is saved: no built-in login. Nothing listens there, so it fails (in about 15 s).
        Dim conn As String = RWStr2INI("Server", "DatabaseConnection")
        RWStr2INI("Server", "DatabaseConnection", "", True)
        ' Posted rather than invoked, because Open waits for the connect timeout and then shows an
        ' error box, which would block an Invoke.
        c.Form.BeginInvoke(New Action(Sub() c.Form.OpenDbConnect()))
        ' OpenDbConnect saves the default string before it opens, so the setting changes long
        ' before the connect fails.
        WaitFor(Function() RWStr2INI("Server", "DatabaseConnection") <> "")
        Assert.Equal("Data Source=(Local);Initial Catalog=MCU;Persist Security Info=False;Integrated Security=SSPI;", RWStr2INI("Server", "DatabaseConnection"))
        ' Gives the posted Open time to fail. Dialog, with an action that does nothing, then
        ' answers the box it shows.
        Threading.Thread.Sleep(10000)
        Assert.StartsWith("ERROR|", c.Dialog(Sub() Threading.Thread.Sleep(0)))
        ' Restores the fixture's string and reconnects, so cnn is open for later tests.
        RWStr2INI("Server", "DatabaseConnection", conn, True)
        Assert.True(c.OnForm(Function() c.Form.OpenDbConnect()))
    End Sub

    <Fact>
    Public Sub SecondClientHandsOverAndCloses()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FRClient.exe")
        Dim ini As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config.ini")
        ' The launched FRClient reads the Config.ini next to FRClient.exe, so the login is written
        ' there.
        RWStr2INI("Server", "CUserName", "admin:1234", True, ini)
        ' A process whose command line only names FRClient.exe is no FRClient.
        Dim viewer As Process = Process.Start("tail", "-f """ & exe & ".config""")
        Dim first As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
        Try
            ' The first instance gets 6 s to start before the second one is launched.
            Threading.Thread.Sleep(6000)
            Dim second As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
            ' The second instance finds the first, hands over and closes within 20 s, while the
            ' first keeps running.
            Assert.True(second.WaitForExit(20000))
            Assert.False(first.HasExited)
            ' The second leaves the saved settings as they were.
            Assert.Equal("admin:1234", RWStr2INI("Server", "CUserName", "", False, ini))
        Finally
            ' Killed in Finally so that no FRClient or tail is left running after a failed assert.
            first.Kill()
            viewer.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub TabsShowTheUsersRowsAndTheHeaderBoxSetsAColumn()
        SelectTab(0)
        ' Only card 111 of machine 5 shows; card 999 belongs to machine 9, another user's.
        WaitFor(Function() Cards() = "111")
        SelectTab(8)
        WaitFor(Function() c.OnForm(Function() Grid(8).Rows.Count > 0))
        ' Column 1 of grid 8 lists machine 5 alone.
        Assert.Equal({"5"}, c.OnForm(Function() Grid(8).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(1).Value.ToString).ToArray()))
        SelectTab(0)
        WaitFor(Function() c.OnForm(Function() Grid(0).Controls.ContainsKey("Ck_AutoUp")))
        ' A header box shown sits on its column's header cell.
        Dim shown As CheckBox = Nothing
        WaitFor(Function() c.OnForm(Function()
                                        shown = Grid(0).Controls.OfType(Of CheckBox).FirstOrDefault(Function(b) b.Visible)
                                        Return shown IsNot Nothing
                                    End Function))
        ' Mid from character 4 drops the prefix, so Ck_AutoUp gives AutoUp, the column the box
        ' belongs to. Row -1 is the header row.
        Dim cell As Rectangle = c.OnForm(Function() Grid(0).GetCellDisplayRectangle(Grid(0).Columns(Mid(shown.Name, 4)).Index, -1, True))
        Assert.Equal(New Point(cell.X + 1, cell.Y), c.OnForm(Function() shown.Location))
        ' Each value, checked and then unchecked, must reach every row and, after 保存, the
        ' database.
        For Each value As Boolean In {True, False}
            c.OnForm(Sub() CType(Grid(0).Controls("Ck_AutoUp"), CheckBox).Checked = value)
            Assert.All(c.OnForm(Function() Grid(0).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("AutoUp").Value).ToArray()), Sub(v) Assert.Equal(value, v))
            ' 保存 stores what the box set, the current row's value too. The click is posted, so an
            ' error box does not hold the test; the call after it returns once the click is done.
            c.Form.BeginInvoke(New Action(Sub() c.Form.ToolStripButton3.PerformClick()))
            c.OnForm(Sub() Threading.Thread.Sleep(0))
            Assert.Equal(value, CBool(c.Exec("SELECT AutoUp FROM FR_M_EmpList WHERE Card = '111'")))
        Next
        ' The refresh drops anything left unsaved on tab 0.
        c.OnForm(Sub() c.Form.ToolStripButton2.PerformClick())
    End Sub

    <Fact>
    Public Sub SaveWritesAddedChangedAndDeletedRowsAndDeleteRemoves()
        ShowTabZero()
        c.OnForm(Sub()
                     Dim dt As DataTable = Grid(0).DataSource
                     ' Values follow the table's column order. One 保存 writes both added rows and
                     ' the edited name of card 111.
                     dt.Rows.Add(5, "222", "李四", 0, 0, 0, 0, 0, True, DBNull.Value, DBNull.Value)
                     dt.Rows.Add(5, "333", "王五", 0, 0, 0, 0, 0, True, DBNull.Value, DBNull.Value)
                     dt.Select("Card = '111'")(0)("Name") = "张三丰"
                     c.Form.ToolStripButton3.PerformClick()
                 End Sub)
        Assert.Equal("张三丰", c.Exec("SELECT Name FROM FR_M_EmpList WHERE Card = '111'"))
        Assert.Equal(3, c.Exec("SELECT COUNT(*) FROM FR_M_EmpList WHERE MID = 5"))
        ' 删除 takes the rows of the selected cells, and saves.
        c.OnForm(Sub()
                     Grid(0).ClearSelection()
                     ' One selected cell is enough for its row to be deleted.
                     Grid(0).Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.IsNewRow AndAlso r.Cells("Card").Value = "222").Cells(1).Selected = True
                     c.Form.ToolStripSplitButton1.PerformButtonClick()
                 End Sub)
        Assert.Equal(0, c.Exec("SELECT COUNT(*) FROM FR_M_EmpList WHERE Card = '222'"))
        ' A row added behind the form's back shows only after 刷新. With 222 deleted, the list
        ' becomes 111,333,444.
        c.Exec("INSERT INTO FR_M_EmpList (MID, Card, Name) VALUES (5, '444', N'赵六')")
        c.OnForm(Sub() c.Form.ToolStripButton2.PerformClick())
        WaitFor(Function() Cards() = "111,333,444")
        ' 全部删除 takes every row of the tab: the user's rows, not another user's.
        c.OnForm(Sub() c.Form.ToolStripMenuItem1.PerformClick())
        Assert.Equal(0, c.Exec("SELECT COUNT(*) FROM FR_M_EmpList WHERE MID = 5"))
        Assert.Equal(1, c.Exec("SELECT COUNT(*) FROM FR_M_EmpList WHERE MID = 9"))
        ' Card 111 and the grid are restored for later tests.
        c.Exec("INSERT INTO FR_M_EmpList (MID, Card, Name) VALUES (5, '111', N'张三')")
        c.OnForm(Sub() c.Form.ToolStripButton2.PerformClick())
    End Sub

    <Fact>
    Public Sub UserTabReadsSNRegistersAndRefusesDuplicates()
        SelectTab(9)
        c.Terminal.Data = Text.Encoding.ASCII.GetBytes("SN00000007")
        c.OnForm(Sub() c.Form.Button5.PerformClick())
        ' The list holds one item: machine number 7 and its SN, separated by a tab.
        Assert.Equal({"7" & Chr(9) & "SN00000007"}, c.OnForm(Function() c.Form.ListBox1.Items.Cast(Of Object).Select(Function(x) x.ToString).ToArray()))
        c.OnForm(Sub() c.Form.Button2.PerformClick())
        Assert.Equal("admin", c.Exec("SELECT UserName FROM FR_M_McList WHERE MID = 7 AND SN = 'SN00000007'"))
        Assert.StartsWith("注册失败!|原因:机号或SN已存在", c.Dialog(Sub() c.Form.Button2.PerformClick()))
        c.OnForm(Sub() c.Form.Button1.PerformClick())
        Assert.Equal(0, c.OnForm(Function() c.Form.ListBox1.Items.Count))
        ' Removes machine 7 so it can be registered again.
        c.Exec("DELETE FROM FR_M_McList WHERE MID = 7")
    End Sub

    <Fact>
    Public Sub TerminalButtonsReachTheTerminalAndReportOkOrTheError()
        SelectTab(9)
        c.Terminal.Data = Text.Encoding.ASCII.GetBytes("ID:007")
        ' Cleared under the lock so that only this test's frames are counted.
        SyncLock c.Terminal.Codes
            c.Terminal.Codes.Clear()
        End SyncLock
        Assert.Equal("Message|操作完成,OK!", c.Dialog(Sub() c.Form.Button4.PerformClick()))
        Assert.StartsWith("Message|操作完成,OK!", c.Dialog(Sub() c.Form.Button3.PerformClick()))
        Assert.Equal("Message|操作完成,OK!", c.Dialog(Sub() c.Form.Button6.PerformClick()))
        Assert.Equal("Message|操作完成,OK!", c.Dialog(Sub() c.Form.Button7.PerformClick()))
        ' Button8 first opens a prompt, answered with 8. The next Dialog, whose action does
        ' nothing, answers the OK box that follows.
        Assert.Equal("input", c.Dialog(Sub() c.Form.Button8.PerformClick(), "8"))
        Assert.Equal("Message|操作完成,OK!", c.Dialog(Sub() Threading.Thread.Sleep(0)))
        ' Six frames from five buttons, recorded by byte 13 in the order they were sent.
        Assert.Equal(New Byte() {&H4A, &H50, &H48, &H49, &H52, &H57}, c.Terminal.Codes.ToArray())
        ' A silent terminal makes the form give up waiting. Finally turns replies back on for
        ' later tests.
        c.Terminal.Silent = True
        Try
            Assert.Equal("ERROR|机器无应答", c.Dialog(Sub() c.Form.Button7.PerformClick()))
        Finally
            c.Terminal.Silent = False
        End Try
        ' In server mode 服务器参数写到机器 takes only the password of the setting HostSetupPwd.
        RWStr2INI("Server", "HostSetupPwd", "abc", True)
        c.OnForm(Sub() c.Form.AxSPKQJ.ConnectMode = 2)
        Try
            ' Each round clicks Button3 anew and types one password: 88888888 first, then abc, the
            ' HostSetupPwd value. Only after abc does the OK box follow.
            For Each pwd As String In {"88888888", "abc"}
                Assert.StartsWith("Message|服务器模式不允许更改服务器参数", c.Dialog(Sub() c.Form.Button3.PerformClick()))
                Assert.Equal("input", c.Dialog(Sub() Threading.Thread.Sleep(0), pwd))
            Next
            Assert.StartsWith("Message|操作完成,OK!", c.Dialog(Sub() Threading.Thread.Sleep(0)))
        Finally
            ' ConnectMode 0 is put back so later terminal tests run outside server mode.
            c.OnForm(Sub() c.Form.AxSPKQJ.ConnectMode = 0)
        End Try
    End Sub

    <Fact>
    Public Sub ExportWritesTheListAndImportReadsItBack()
        ' Tab 0 is loaded first because export reads its grid.
        ShowTabZero()
        ' The buttons are on the user tab; they export the list tab's grid.
        SelectTab(9)
        Dim xls As String = Path.Combine(Application.StartupPath, "名单.xls")
        Assert.StartsWith("成功导出 ", c.Dialog(Sub() c.Form.Button9.PerformClick()))
        Assert.Contains(Chr(9) & "111" & Chr(9) & "张三", File.ReadAllText(xls))
        ' With machine 5's rows gone, import brings card 111 back from the file.
        c.Exec("DELETE FROM FR_M_EmpList WHERE MID = 5")
        c.OnForm(Sub() c.Form.Button10.PerformClick())
        Assert.Equal("张三", c.Exec("SELECT Name FROM FR_M_EmpList WHERE MID = 5 AND Card = '111'"))
        ' Columns 2 and 3 go in as text (leading zeros kept), the rest as numbers; the import stops
        ' at the first row whose machine number is not a number.
        File.WriteAllText(xls, "机号" & vbLf & "5" & Chr(9) & "0077" & Chr(9) & "甲" & Chr(9) & "3" & vbLf & "x" & Chr(9) & "88" & vbLf & "5" & Chr(9) & "99" & vbLf)
        ' The file holds a header, then 5/0077/甲/3, then x/88, then 5/99. The 0077 row goes in
        ' with PG0 3, the x row stops the import, so neither 88 nor 99 is stored.
        c.OnForm(Sub() c.Form.Button10.PerformClick())
        Assert.Equal(3, c.Exec("SELECT PG0 FROM FR_M_EmpList WHERE Card = '0077'"))
        Assert.Equal(0, c.Exec("SELECT COUNT(*) FROM FR_M_EmpList WHERE Card IN ('88', '99')"))
        ' Removes the file so the start folder is left as it was found.
        File.Delete(xls)
    End Sub

    <Fact>
    Public Sub GprsTogglesTheLocalIpAndTheSettingsRoundTrip()
        c.OnForm(Sub()
                     c.Form.CheckBox1.Checked = False
                     c.Form.ComboBox4.Text = "192.168.1.9"
                 End Sub)
        Assert.True(c.OnForm(Function() c.Form.ComboBox4.Enabled))
        c.OnForm(Sub() c.Form.CheckBox1.Checked = True)
        Assert.Equal("0.0.0.0", c.OnForm(Function() c.Form.ComboBox4.Text))
        Assert.False(c.OnForm(Function() c.Form.ComboBox4.Enabled))
        c.OnForm(Sub() c.Form.CheckBox1.Checked = False)
        Assert.Equal("192.168.1.9", c.OnForm(Function() c.Form.ComboBox4.Text))
        ' What closing saves (UserDataLoad(True)) comes back at the next start (UserDataLoad(False)).
        Dim userData As Reflection.MethodInfo = GetType(Client).GetMethod("UserDataLoad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        c.OnForm(Sub()
                     c.Form.ComboBox8.Text = "10.0.0.2"
                     ' Writes the eight boxes and CheckBox1 to userda1 and the login to CUserName.
                     ' The boxes are then emptied so that the read must refill them.
                     userData.Invoke(c.Form, {True})
                     c.Form.ComboBox8.Text = ""
                     c.Form.ComboBox4.Text = ""
                     userData.Invoke(c.Form, {False})
                 End Sub)
        Assert.Equal("10.0.0.2", c.OnForm(Function() c.Form.ComboBox8.Text))
        Assert.Equal("192.168.1.9", c.OnForm(Function() c.Form.ComboBox4.Text))
        ' The password is kept encrypted, and read back.
        Assert.StartsWith("admin:", RWStr2INI("Server", "CUserName"))
        ' The stored password is Base64 of DPAPI output, not 1234.
        Assert.NotEqual("admin:1234", RWStr2INI("Server", "CUserName"))
        c.OnForm(Sub()
                     c.Form.TextBox2.Text = ""
                     userData.Invoke(c.Form, {False})
                 End Sub)
        Assert.Equal("1234", c.OnForm(Function() c.Form.TextBox2.Text))
        Assert.Equal("7,1,9600,192.168.1.9,000000,0.0.0.0,8788,10.0.0.2,False", RWStr2INI("Temp", "userda1"))
    End Sub

    <Fact>
    Public Sub SettingsAreWrittenToConfigIniInAFolderNamedInChinese()
        ' A new folder, named in Chinese plus a GUID, so no earlier run's file is found.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "客户端" & Guid.NewGuid().ToString("N"))).FullName
        Assert.Equal("admin:x", RWStr2INI("Server", "CUserName", "admin:x", True, Path.Combine(dir, "Config.ini")))
        Assert.Equal("admin:x", RWStr2INI("Server", "CUserName", "", False, Path.Combine(dir, "Config.ini")))
        ' Only Config.ini is left in the folder afterwards.
        Assert.Equal({"Config.ini"}, Directory.GetFiles(dir).Select(Function(f) Path.GetFileName(f)).ToArray())
    End Sub
End Class
