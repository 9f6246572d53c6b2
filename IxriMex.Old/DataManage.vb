''' <summary>
''' Holds the program's shared state and helpers: one SQL Server connection, a table of controller
''' records kept as ListViewItems indexed by controller ID, INI-file settings, and two threads that
''' each run a hidden form. OpenMsSqlConn opens a connection from the string stored in Config.ini,
''' and ExecuteSql and AddEnrolCard run their commands on the cnn field. getMcuIpPort and
''' McuNoteAddr read and write the IP, port and record-address columns of each AllMcuDa entry.
''' DataSaveTh and AutoUpdateData are thread entry points that each run a message loop on an
''' invisible form. AddEnrolCard uses the SetupData form that AutoUpdateData creates, so that thread
''' must be running first.
''' </summary>
Module DataManage

    ''' <summary>
    ''' Shared connection used by ExecuteSql and AddEnrolCard; it must be open before either runs.
    ''' </summary>
    Public cnn As SqlClient.SqlConnection

    ''' <summary>
    ''' Invisible form whose message loop DataSaveTh runs; Invoke on it runs delegates such as
    ''' dl_Invoke on that thread.
    ''' </summary>
    Public DataThread As Form

    ''' <summary>
    ''' ANSI INI-file API used only by RWStr2INI.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Column indices into the SubItems of each AllMcuDa entry.
    ''' </summary>
    Public Enum AllMcuDaType
        LVMcuGN = 0
        LVMcuId = 1
        LVMcuIp = 2
        LVMcuPort = 3
        LVMcuAddr = 4
        LVMcuDate = 5
        LVMcuSN = 6
        LVMcuPlace = 7
        LVMcuTableNa = 8
        LVMcuGID = 9
    End Enum

    Public Structure IpAndPort
        Public Ip As String
        Public Port As Integer
    End Structure

    Public MainForm As frmKQ = frmKQ
    Public sqlConnStr As String = ""

    ''' <summary>
    ''' Indexed directly by controller ID (0 to 32767); IDs with no record stay Nothing, which
    ''' getMcuIpPort and McuNoteAddr treat as "not found".
    ''' </summary>
    Public AllMcuDa(32767) As ListViewItem
    Public KQNoteList As New Collection
    Public cmdNew(32767) As Byte

    Public OnLineLists As New Collection

    Public Delegate Sub dl_Invoke()
    Public Delegate Function dl_ReIntInvoke() As Integer
    Public Delegate Sub dl_ReInvoke(ByVal msg As Object)
    Public Delegate Sub Invoke_McuDa(ByVal LVitm As ListViewItem)
    Public Delegate Sub dl_ShowNewNote(ByVal McuId As Integer, ByVal Card As String, ByVal dt As Date, ByVal tg As Integer)

    ''' <summary>
    ''' Reads or writes one key in an INI file, by default Config.ini beside the executable. On
    ''' write it returns the API's result as text, where "0" means the write failed. On read,
    ''' NewValOrDefVal is the default that the API returns when the key is missing.
    ''' </summary>
    Public Function RWStr2INI(ByVal lpAppName As String, ByVal lpKeyName As String, _
    Optional ByVal NewValOrDefVal As String = "", Optional ByVal bWrite As Boolean = False, _
    Optional ByVal lpFileName As String = "") As String

        Dim NewValOrDefVal_String As String, ReadString As String, nResult As Integer
        Dim Size As Integer, ReadByteCount As Integer
        Const BUF_SIZE = 256
        If lpFileName = "" Then
            lpFileName = Application.StartupPath + "\Config.ini"
        End If

        ' A copy of the file name is passed: Visual Basic hands a Declare's ByVal String back into
        ' the variable passed, cut short where the path is not ASCII.
        If bWrite Then
            nResult = WritePrivateProfileString(lpAppName, lpKeyName, NewValOrDefVal, lpFileName.Clone)
            NewValOrDefVal_String = nResult.ToString
        Else
            ' The 256-character buffer of NULs caps a read value at 255 characters; anything
            ' longer comes back cut short.
            ReadString = New String(Chr(0), BUF_SIZE)
            Try
                Size = ReadString.Length
                ReadByteCount = GetPrivateProfileString(lpAppName, lpKeyName, NewValOrDefVal, _
                ReadString, Size, lpFileName.Clone)
                ' Keeps only the text before the first NUL; if that step throws, the Catch makes
                ' the result an empty string.
                NewValOrDefVal_String = Left(ReadString, InStr(ReadString, Chr(0)) - 1)
            Catch ex As Exception
                NewValOrDefVal_String = ""
            End Try
        End If
        Return NewValOrDefVal_String
    End Function

    ''' <summary>
    ''' Runs a .sql script from the startup folder in batches on cnn; it returns False when the file
    ''' does not exist.
    ''' </summary>
    Public Function ExecuteSql(ByVal sqlFileName As String, Optional ByVal TableName As String = Nothing) As Boolean
        Dim filePath As String = Application.StartupPath + "\" & sqlFileName & ".sql"
        ExecuteSql = False
        If Not System.IO.File.Exists(filePath) Then
            Exit Function
        End If

        On Error Resume Next

        ExecuteSql = False
        Dim sw As System.IO.StreamReader = System.IO.File.OpenText(filePath)
        filePath = sw.ReadToEnd
        sw.Close()
        If IsNothing(TableName) Then TableName = sqlFileName
        ' With sqlFileName "Emp" and TableName "EmpA", every "EmpX" in the script becomes "EmpA",
        ' so one script can create differently named tables.
        If sqlFileName <> TableName Then filePath = Replace(filePath, sqlFileName & "X", TableName)

        Dim sqls() As String
        Dim cmd As SqlClient.SqlCommand
        Dim i As Integer

        ' Splits on "GO" followed by CRLF without regard to case, so a line ending in "go" inside
        ' the SQL text also splits the batch.
        sqls = Split(filePath, "GO" & vbCrLf, -1, CompareMethod.Text)

        ' Under On Error Resume Next a failing batch does not stop the loop; the result becomes
        ' True when Err.Number is 0 after a batch.
        For i = 0 To sqls.Length - 1
            If sqls(i) <> "" Then
                cmd = New SqlClient.SqlCommand(sqls(i), cnn)
                cmd.ExecuteNonQuery()
                If Err.Number = 0 Then ExecuteSql = True
            End If
        Next

    End Function

    ''' <summary>
    ''' Drains KQNoteList through ExpOneNotePacket: a False result is retried once, and two False
    ''' results in a row end the sub. The loop relies on ExpOneNotePacket shrinking the collection.
    ''' </summary>
    Public Sub addNewNote()
        Do Until KQNoteList.Count <= 0
            If ExpOneNotePacket() = False Then
                If ExpOneNotePacket() = False Then Exit Sub
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Any failure, such as a Nothing entry or port text that is not numeric, gives Ip "" and Port
    ''' 0.
    ''' </summary>
    Public Function getMcuIpPort(ByVal McuID As Integer) As IpAndPort
        getMcuIpPort = New IpAndPort
        Try
            getMcuIpPort.Ip = AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuIp).Text() '  客户端IP地址
            getMcuIpPort.Port = AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuPort).Text() '  客户端进程端口号
        Catch ex As Exception
            getMcuIpPort.Ip = ""
            getMcuIpPort.Port = 0
        End Try

    End Function

    ''' <summary>
    ''' The getter returns the LVMcuAddr column as an Integer, or -3 when the port text is negative,
    ''' when the entry is missing, when the serial does not match, or on any exception. It returns
    ''' -2 instead when McuID equals tempMcuId.
    ''' </summary>
    Public Property McuNoteAddr(ByVal McuID As Integer, Optional ByVal McuSN As String = "") As Integer
        Get
            Try
                If Not IsNothing(AllMcuDa(McuID)) Then
                    If AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuPort).Text() < 0 Then Return -3
                    ' A serial longer than one character must match the stored one, or the stored
                    ' serial must equal McuID padded to six digits (ID 42 gives "000042").
                    If McuSN.Length > 1 Then
                        If AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuSN).Text() = McuSN Or AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuSN).Text() = McuID.ToString.PadLeft(6, "0") Then Return AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuAddr).Text()
                    Else
                        Return AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuAddr).Text()
                    End If

                End If
            Catch ex As Exception
            End Try
            If McuID = tempMcuId Then Return -2 Else Return -3
        End Get
        Set(ByVal Value As Integer)
            Try
                If Not IsNothing(AllMcuDa(McuID)) Then
                    ' Unlike the getter, the setter writes only on an exact serial match, with no
                    ' padded-ID fallback.
                    If McuSN.Length > 1 Then
                        If AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuSN).Text() = McuSN Then AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuAddr).Text() = Value
                    Else
                        AllMcuDa(McuID).SubItems(AllMcuDaType.LVMcuAddr).Text() = Value
                    End If

                End If
            Catch ex As Exception
            End Try

        End Set
    End Property

    ''' <summary>
    ''' EnrolDa(0) holds the received packet bytes; EnrolDa(1) and EnrolDa(2) are passed unchanged
    ''' to UdpSend for both the reply and the rejection.
    ''' </summary>
    Public Sub AddEnrolCard(ByVal EnrolDa As Object)
        Try
            Dim EnrolBuf() As Byte = EnrolDa(0)
            ' Little-endian ID from bytes 2 and 3: byte 2 = &H34 and byte 3 = &H12 give 4660.
            Dim McuId As Integer = (EnrolBuf(3) * 256 + EnrolBuf(2)).ToString
            ' Bytes 4 to 7 read big-endian as a decimal card number padded to ten digits: 00 01 E2
            ' 40 gives "0000123456".
            Dim cardId As String = CLng("&H" & Hex(EnrolBuf(4)).PadLeft(2, "0") & Hex(EnrolBuf(5)).PadLeft(2, "0") & Hex(EnrolBuf(6)).PadLeft(2, "0") & Hex(EnrolBuf(7)).PadLeft(2, "0")).ToString.PadLeft(10, "0")
            Dim scmd As New SqlClient.SqlDataAdapter("SELECT Name, PG0, PG1, msg, spid, UpType FROM FR_M_EmpList WHERE (UpType < 2) AND (MID = @MID) AND (Card = @Card)", cnn)
            scmd.SelectCommand.Parameters.AddWithValue("@MID", McuId)
            scmd.SelectCommand.Parameters.AddWithValue("@Card", cardId)
            Dim dt As New DataTable
            scmd.Fill(dt)
            If dt.Rows.Count > 0 Then
                SetupData.AxKQJ.SendDaId = -3
                ' The last argument packs spid into the high byte and msg into the low byte.
                SetupData.AxKQJ.EnrolCard(McuId, cardId, dt.Rows(0).Item(0), dt.Rows(0).Item(1), dt.Rows(0).Item(2), dt.Rows(0).Item(4) * 256 + dt.Rows(0).Item(3))
                UdpSend(SetupData.AxKQJ.InceptAnnal(AlveRel.InceptType.McuEnrolCard1, 0).Clone, EnrolDa(1), EnrolDa(2))
                ' UpType is below 2 here, so an odd value means 1; And 254 clears that low bit,
                ' storing 0 in AutoUp.
                If dt.Rows(0)("UpType") Mod 2 = 1 Then
                    Dim cmd As New SqlClient.SqlCommand("UPDATE FR_M_EmpList SET AutoUp = @AutoUp WHERE (MID = @MID) AND (Card = @Card)", cnn)
                    cmd.Parameters.AddWithValue("@AutoUp", dt.Rows(0)("UpType") And 254)
                    cmd.Parameters.AddWithValue("@MID", McuId)
                    cmd.Parameters.AddWithValue("@Card", cardId)
                    cmd.ExecuteNonQuery()
                End If
            Else
                UdpSend(SendTextToMcu(McuId, "-非法卡-"), EnrolDa(1), EnrolDa(2))
            End If
            dt.Clear()
            scmd.Dispose()
        Catch ex As Exception
            Debug.Print("名单注册失败！" + vbCr + ex.Message + Now)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the connection string from the Server/DatabaseConnection key. If that is shorter than
    ''' two characters, it falls back to a local integrated-security default and saves that back to
    ''' the INI file.
    ''' </summary>
    Public Function OpenMsSqlConn(ByRef cn As SqlClient.SqlConnection) As Boolean
        Try
            If sqlConnStr.Length < 2 Then
                sqlConnStr = RWStr2INI("Server", "DatabaseConnection")
                If sqlConnStr.Length < 2 Then
                    sqlConnStr = "Data Source=(Local);Initial Catalog=MCU;Persist Security Info=True;Integrated Security=SSPI;"
                    RWStr2INI("Server", "DatabaseConnection", sqlConnStr, True)
                End If
            End If

            ' Because cn is passed ByRef, a Nothing argument is replaced by the new connection.
            ' Any state other than Closed leaves the connection as it is.
            If IsNothing(cn) Then
                cn = New SqlClient.SqlConnection(sqlConnStr)
                cn.Open()
            Else
                If cn.State = ConnectionState.Closed Then
                    cn.ConnectionString = sqlConnStr
                    cn.Open()
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Late-bound Close with every error swallowed, including a Nothing argument.
    ''' </summary>
    Public Sub CloseSqlConn(ByRef cn As Object)
        Try
            cn.Close()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub DataSaveTh()
        Threading.Thread.CurrentThread.Name = "数处理线程"
        Threading.Thread.CurrentThread.IsBackground = True
        ' Application.Run creates this form's handle and keeps the message loop alive until the
        ' form closes.
        DataThread = New Form

        With DataThread
            .Opacity = 0
            .ShowInTaskbar = False
            .WindowState = FormWindowState.Minimized
        End With
        Application.Run(DataThread)
    End Sub
    Public SetupData As SetupMcu
    ''' <summary>
    ''' Controller ID for which McuNoteAddr returns -2 instead of -3.
    ''' </summary>
    Public tempMcuId As Integer
    Public Sub AutoUpdateData()
        Threading.Thread.CurrentThread.Name = "检测数据库更新"
        Threading.Thread.CurrentThread.IsBackground = True

        SetupData = New SetupMcu
        ' UDP mode is set before Application.Run, so the control starts in UDP mode.
        SetupData.AxKQJ.ConnectMode = AlveRel.ConnectType.Udp
        With SetupData
            .Opacity = 0
            .ShowInTaskbar = False
            .WindowState = FormWindowState.Minimized
        End With
        Application.Run(SetupData)
    End Sub

End Module
