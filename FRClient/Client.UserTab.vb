' Backs a form tab that puts select-all checkboxes into grid headers, sends commands to a device
' control, exports a grid to Excel and imports it back, and registers device serial numbers. The
' header checkboxes are created lazily on each grid paint, and toggling one writes to every row of
' its column. Each device handler passes the number in ComboBox1 to AxSPKQJ and shows the
' control's error text when the call fails. Button5 reads serial numbers into ListBox1 as
' tab-separated lines, which Button2 later splits and inserts. Button9 writes 名单.xls beside the
' executable with headers in row 1, and Button10 reads rows from row 2 of that file.
Partial Friend Class Client
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Device control that every handler in the SPKQJ region calls; each call gets the number typed
    ''' in ComboBox1.
    ''' </summary>
    Friend WithEvents AxSPKQJ As AxAlveRel.AxSPKQJ3

#Region "CheckBox"
    ''' <summary>
    ''' Checkbox names are "Ck_" plus the column name, so dropping the first three characters gives
    ''' the column; for example "Ck_Sel" gives column "Sel".
    ''' </summary>
    Private Sub ckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dgv As DataGridView = sender.Parent
        Dim columnIndex As Integer = dgv.Columns(Strings.Mid(sender.name, 4, 99)).Index
        Dim i As Integer
        For i = 0 To dgv.Rows.Count - 1
            ' The new-row placeholder is skipped, so no value is written to a row that does not
            ' exist yet.
            If Not dgv.Rows(i).IsNewRow Then dgv.Rows(i).Cells(columnIndex).Value = sender.Checked
        Next
        ' Commits the current cell edit so the grid shows the new values.
        dgv.EndEdit()
    End Sub
    Private Sub DataGridView_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        ' Does no layout while the form is hidden.
        If Not Me.Visible Then Exit Sub
        Dim i As Integer
        Dim objCheckBox As CheckBox
        Dim objCtlName As String
        Dim cPos As Point
        For i = 0 To sender.Columns.Count - 1
            If InStr(sender.Columns(i).CellType.Name, "CheckBox", CompareMethod.Text) > 0 Then
                'CheckBox名称指定为: Ck_ + DataField, 建立DataGridView时CheckBox列的DataField要与ck_后的名称一致的
                objCtlName = "Ck_" & sender.Columns(i).Name
                ' The checkbox is looked up by name first, so repeated paints reuse one checkbox
                ' per column and add one handler only.
                objCheckBox = sender.Controls(objCtlName)
                If IsNothing(objCheckBox) Then
                    objCheckBox = New System.Windows.Forms.CheckBox
                    objCheckBox.Name = objCtlName
                    objCheckBox.Text = sender.Columns(i).HeaderText
                    AddHandler objCheckBox.CheckedChanged, AddressOf ckBox_CheckedChanged
                    sender.Controls.Add(objCheckBox)
                End If
                cPos = sender.GetCellDisplayRectangle(i, -1, True).Location
                If cPos.X > 0 Then
                    ' This branch is reached only while the header cell is displayed. Off-screen
                    ' columns give X 0, and their checkbox is hidden. The checkbox is the grid's
                    ' own child, so the cell's place in the grid is its place.
                    cPos.Offset(1, 0)
                    objCheckBox.Location = cPos
                    ' Sized 6 pixels smaller than the header cell so the cell's border stays
                    ' visible.
                    objCheckBox.Size = New System.Drawing.Size(sender.Columns(i).Width - 6, sender.ColumnHeadersHeight - 6)
                    objCheckBox.Visible = True
                Else
                    objCheckBox.Visible = False
                End If
            End If
        Next
    End Sub
#End Region

#Region "密码箱控制器(SPKQJ)"

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim TestMsg As String = ""
        Try
            ' TestKQJ reports success by returning a non-empty string; on an empty string the
            ' message comes from ErrNumber.
            TestMsg = AxSPKQJ.TestKQJ(Int(ComboBox1.Text))
            If TestMsg <> "" Then
                MsgBox("操作完成,OK!", MsgBoxStyle.Information, "Message")
            Else
                MsgBox(AxSPKQJ.get_GetErrMessage(AxSPKQJ.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' For connect modes other than cn_comm and cn_tcip, the user must answer Yes (the default
        ' button is No) and enter the password before anything is written.
        If (AxSPKQJ.ConnectMode <> AlveRel.ConnectType.cn_comm) And (AxSPKQJ.ConnectMode <> AlveRel.ConnectType.cn_tcip) Then
            If MessageBox.Show("服务器模式不允许更改服务器参数" & vbCrLf & "注意:更改服务器参后机器可能再也无法连接!" & vbCrLf & "是否继续要更改???", "Message", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            Else
                Dim Input As String = InputBox("请输入密码" & vbCrLf & "注意:更改服务器参后机器可能再也无法连接!", "输入")
                ' The password is the setting HostSetupPwd. Any other input, including Cancel
                ' (which returns ""), or no such setting aborts without contacting the device.
                If Input = "" Or Input <> RWStr2INI("Server", "HostSetupPwd") Then Exit Sub
            End If
        End If
        Dim bFlag As Boolean
        Try
            'IP最后一段为MODID
            Dim IP As String = ComboBox4.Text
            IP = Strings.Mid(IP, 1, InStrRev(IP, ".")) & Int(ComboBox1.Text) Mod 256
            bFlag = AxSPKQJ.IPUp(Int(ComboBox1.Text), IP, 0, ComboBox5.Text)
            ' HostSetup is sent only when IPUp succeeded, so a failed IP change writes no host
            ' settings.
            If bFlag Then bFlag = AxSPKQJ.HostSetup(Int(ComboBox1.Text), ComboBox8.Text, ComboBox7.Text, ComboBox6.Text)
            If bFlag Then
                MsgBox("操作完成,OK!" & vbCrLf & "重启后生效!", MsgBoxStyle.Information, "Message")
            Else
                MsgBox(AxSPKQJ.get_GetErrMessage(AxSPKQJ.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Try
            Dim bFlag As Boolean
            ' Non-numeric text in ComboBox1 makes Int throw, which the Catch shows as a message;
            ' every device handler here behaves the same way.
            bFlag = AxSPKQJ.InitMachine(Int(ComboBox1.Text), AlveRel.MCUInitType.mInitValA)
            If bFlag Then
                MsgBox("操作完成,OK!", MsgBoxStyle.Information, "Message")
            Else
                MsgBox(AxSPKQJ.get_GetErrMessage(AxSPKQJ.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim strTest As String = ""
        Try
            strTest = AxSPKQJ.MCU_SN(Int(ComboBox1.Text), "0")
            If strTest <> "" Then
                ' Stores "ModID<Tab>SN", the format Button2 splits on Chr(9).
                ListBox1.Items.Add(ComboBox1.Text & Chr(9) & strTest)
            Else
                MsgBox(AxSPKQJ.get_GetErrMessage(AxSPKQJ.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Try
            Dim bFlag As Boolean
            ' Offers 3 as the default; Cancel or an empty answer returns "" and stops before the
            ' device is called.
            Dim newModID As String = InputBox("新机号", "输入", CStr(3))
            If newModID = "" Then Exit Sub
            bFlag = AxSPKQJ.IDUp(Int(ComboBox1.Text), Int(newModID))
            If bFlag Then
                MsgBox("操作完成,OK!", MsgBoxStyle.Information, "Message")
            Else
                MsgBox(AxSPKQJ.get_GetErrMessage(AxSPKQJ.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Try
            Dim bFlag As Boolean
            bFlag = AxSPKQJ.S_RESET(Int(ComboBox1.Text))
            If bFlag Then
                MsgBox("操作完成,OK!", MsgBoxStyle.Information, "Message")
            Else
                MsgBox(AxSPKQJ.get_GetErrMessage(AxSPKQJ.ErrNumber), MsgBoxStyle.Critical, "ERROR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try
    End Sub
#End Region

#Region "用户注册"
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim xlApp As Excel.ApplicationClass = Nothing
        Try
            xlApp = New Excel.ApplicationClass
            Dim xlBook As Excel.Workbook = xlApp.Workbooks.Add()
            Dim xlSheet As Excel.Worksheet
            xlSheet = xlBook.Worksheets(1)
            Dim filename As String = System.Windows.Forms.Application.StartupPath & "\名单.xls"
            Dim i, j As Integer
            For i = 0 To DataGridView1.ColumnCount - 1
                xlSheet.Cells(1, i + 1) = DataGridView1.Columns(i).HeaderText
            Next

            For i = 0 To DataGridView1.RowCount - 1
                ' Column 2 is set to text format before it is filled, so values such as digit
                ' strings are stored as typed and not turned into numbers.
                xlSheet.Cells(i + 2, 2).NumberFormat = "@"
                For j = 0 To DataGridView1.ColumnCount - 1
                    ' Cells with no value are left blank, and Button10 skips blank cells.
                    If (DataGridView1(j, i).Value IsNot Nothing) Then xlSheet.Cells(i + 2, j + 1) = DataGridView1(j, i).Value.ToString
                Next
            Next
            ' With alerts and the overwrite prompt off, SaveAs replaces an existing 名单.xls without
            ' asking.
            xlApp.DisplayAlerts = False
            xlApp.AlertBeforeOverwriting = False
            xlSheet.SaveAs(filename)
            xlBook.Close()
            xlApp.Workbooks.Close()
            xlApp.Quit()
            MessageBox.Show(filename, "成功导出 " & (i - 1).ToString & " 条", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            ' Excel is quit on a failure too, so no hidden Excel stays behind.
            If xlApp IsNot Nothing Then xlApp.Quit()
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim xlApp As Excel.ApplicationClass = Nothing
        Try
            xlApp = New Excel.ApplicationClass
            Dim xlBook As Excel.Workbook = xlApp.Workbooks.Open(System.Windows.Forms.Application.StartupPath & "\名单.xls")
            Dim xlSheet As Excel.Worksheet = xlBook.Worksheets(1)
            ' Element 0 collects the column names and element 1 the matching parameter names; both
            ' are reset for each row at the start of the loop.
            Dim insertLists(1) As String
            Dim i As Integer
            Dim s As String
            Dim cnnCmd As SqlClient.SqlCommand

            i = 2
            While True
                Dim cnnParams As New List(Of SqlClient.SqlParameter)
                insertLists(0) = DataGridView1.Columns(0).DataPropertyName
                ' Reading stops at the first row whose first cell is empty or not numeric, so the
                ' import ends at the first blank row.
                s = xlSheet.Cells(i, 1).Text
                If s Is Nothing Then Exit While
                If Not IsNumeric(s) Then Exit While
                insertLists(1) = "@p0"
                ' The first column always goes in, as a decimal, under the first grid column's
                ' DataPropertyName.
                cnnParams.Add(New SqlClient.SqlParameter("@p0", CObj(CDec(s))))
                Dim j As Integer
                ' Sheet columns 2 to 8 map to grid columns 1 to 7; an empty cell leaves both its
                ' column and its parameter out of the INSERT.
                For j = 1 To 7
                    s = xlSheet.Cells(i, j + 1).Text
                    If s.Length > 0 Then
                        insertLists(0) += "," & DataGridView1.Columns(j).DataPropertyName
                        ' Grid columns 1 and 2 are always sent as text; later columns are sent as
                        ' decimals when numeric, for example "12" gives 12D and "A1" stays text.
                        If j <= 2 Or Not IsNumeric(s) Then
                            insertLists(1) += ",@p" & j
                            cnnParams.Add(New SqlClient.SqlParameter("@p" & j, s))
                        Else
                            insertLists(1) += ",@p" & j
                            cnnParams.Add(New SqlClient.SqlParameter("@p" & j, CObj(CDec(s))))
                        End If
                    End If
                Next
                Try
                    cnnCmd = New SqlClient.SqlCommand("INSERT INTO FR_M_EmpList (" & insertLists(0) & ") VALUES (" & insertLists(1) & ")", cnn)
                    cnnCmd.Parameters.AddRange(cnnParams.ToArray())
                    cnnCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try
                i += 1
            End While

            xlBook.Close()
            xlApp.Workbooks.Close()
            xlApp.Quit()
        Catch ex As Exception
            ' Excel is quit on a failure too, so no hidden Excel stays behind.
            If xlApp IsNot Nothing Then xlApp.Quit()
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "ListBox"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ListBox1.Items.Clear()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' "?" marks a failed login; nothing is registered in that case.
        If username = "?" Then
            MessageBox.Show("用户身份认证失败!", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim Dbreload As Boolean
        For i As Integer = 0 To ListBox1.Items.Count - 1
            ' Element 0 is the ModID and element 1 the SN, as written by Button5.
            Dim str() As String = Split(ListBox1.Items(i).ToString, Chr(9))
            Dim cnnCmd As SqlClient.SqlCommand
            Try

                cnnCmd = New SqlClient.SqlCommand("INSERT INTO FR_M_McList (MID, SN, UserName) VALUES (@MID, @SN, @UserName)", cnn)
                cnnCmd.Parameters.AddWithValue("@MID", str(0))
                cnnCmd.Parameters.AddWithValue("@SN", str(1))
                ' A Nothing username is stored as an empty string.
                cnnCmd.Parameters.AddWithValue("@UserName", If(username, ""))
                cnnCmd.ExecuteNonQuery()
                Dbreload = True
            Catch ex As Exception
                ' Each failing line shows its own message and the loop goes on with the rest of
                ' the list.
                MessageBox.Show("原因:机号或SN已存在!不能重复注册!" & vbCrLf & "(" & ListBox1.Items(i).ToString & ")", "注册失败!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Next
        ' The tables are reloaded once, only when at least one insert succeeded.
        If Dbreload Then LoadTables(8, 4)

    End Sub
#End Region

End Class
