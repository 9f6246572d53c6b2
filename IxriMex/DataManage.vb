' Keeps the shared state and helpers of a server that stores terminal records in SQL Server: INI
' settings read and written through the kernel32 profile functions, a daily log file, SQL script
' runs and connection helpers. AllMcuDa holds one ListViewItem per machine id, and its subitems
' double as that machine's data (address, port, record pointer, table name). Record packets queue
' in KQNoteList, and addNewNote drains them. Each stored packet advances the machine's pointer in
' memory and in FR_M_McList, then is acknowledged. Changes for the window go to MainForm by
' BeginInvoke, and two background threads each run a hidden form's message loop.
Option Explicit On
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Module DataManage
    ''' <summary>
    ''' Shared by SaveLocation and ExpOneNotePacket. OpenMsSqlConn creates or reopens it on demand,
    ''' and DataSaveTh closes both connections when its loop ends.
    ''' </summary>
    Public cn2 As SqlClient.SqlConnection
    Public cn3 As SqlClient.SqlConnection
    ''' <summary>
    ''' Nothing until the first OpenMsSqlConn call loads it from the INI file; after that it is
    ''' reused without rereading.
    ''' </summary>
    Public sqlConnStr As String
    ''' <summary>
    ''' The default instance of frmKQ, which receives every BeginInvoke in this module.
    ''' </summary>
    Public MainForm As frmKQ = frmKQ
    ''' <summary>
    ''' A hidden form whose message loop keeps the record thread alive; Close_DataTh closes it.
    ''' </summary>
    Public DataThread As Form
    ''' <summary>
    ''' The ANSI function fills the preallocated lpReturnedString buffer in place and returns the
    ''' count of characters copied.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias _
        "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, _
        ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias _
        "WritePrivateProfileStringA" (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Reads a key; it writes when bWrite is set and the stored value differs, or when the key is
    ''' missing or empty and a non-empty default is given. A default is therefore saved on first
    ''' read. For example, an absent key with NewValOrDefVal "X" writes X and returns "X". Any
    ''' exception returns "".
    ''' </summary>
    Public Function RWStr2INI(ByVal lpAppName As String, ByVal lpKeyName As String, Optional ByVal NewValOrDefVal As String = "", _
                              Optional ByVal bWrite As Boolean = False, Optional ByVal lpFileName As String = "") As String
        If lpFileName = "" Then lpFileName = Application.StartupPath & "\Config.ini"
        ' 500 null characters; the API writes at most nSize-1 characters plus a terminator, so
        ' longer values come back cut short.
        Dim x As String = New String(Chr(0), 500)
        Try
            ' A copy of the file name is passed: Visual Basic hands a Declare's ByVal String back into
            ' the variable passed, cut short where the path is not ASCII.
            If GetPrivateProfileString(lpAppName, lpKeyName, "", x, x.Length, lpFileName.Clone) > 0 Then
                ' Keeps only the text before the first null.
                x = Left$(x, InStr(x, Chr(0)) - 1)
            Else
                x = ""
            End If
            ' An empty stored value with an empty default falls through and returns "", writing
            ' nothing.
            If (bWrite And x <> NewValOrDefVal) Or (x.Length = 0 And NewValOrDefVal.Length > 0) Then
                WritePrivateProfileString(lpAppName, lpKeyName, NewValOrDefVal, lpFileName.Clone)
                Return NewValOrDefVal
            End If
            Return x
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ' 路径处理
    Function GetPath() As String
        Return Application.StartupPath             ' 返回当前应用程序目录
    End Function

    ' 写日志
    Sub WriteLog(strStyle As String, strContent As String)
        ' Static flag shared by every call: a second caller spins in the loop below until the
        ' running call clears it.
        Static IsMe As Boolean
        Do While IsMe
        Loop
        IsMe = True
        Try
            ' The time is formatted once, then parsed back by CDate to name the file, so the entry
            ' header and the file name agree.
            Dim strTime As String = Now().ToString("yyyy-MM-dd HH:mm:ss")
            Dim logPath As String = GetPath() & "\log"
            If My.Computer.FileSystem.DirectoryExists(logPath) = False Then
                My.Computer.FileSystem.CreateDirectory(logPath)
            End If
            ' One file per day, named log\yyyyMMdd.txt under the startup folder.
            logPath = logPath & "\" & CDate(strTime).ToString("yyyyMMdd") & ".txt"
            ' The file is created empty first so the append below always has a target.
            If My.Computer.FileSystem.FileExists(logPath) = False Then
                My.Computer.FileSystem.WriteAllText(logPath, String.Empty, False)
            End If
            Dim str As String = String.Empty
            str = "******************" & strTime & "**********************" & vbCrLf
            str = str & "*************操作类型[" & strStyle & "]***************" & vbCrLf
            str = str & "***************错误原因***************" & vbCrLf
            str = str & strContent & vbCrLf & vbCrLf & vbCrLf
            My.Computer.FileSystem.WriteAllText(logPath, str, True)
            ' The form's thread shows the message; the log does not wait for it.
            MainForm.BeginInvoke(New dl_ReInvoke(AddressOf MainForm.MessageShow), strContent)
        Catch ex As Exception

        End Try
        ' Reached even after an error, since the Catch swallows it, so the flag is never left set.
        IsMe = False
    End Sub
    ''' <summary>
    ''' Reads &lt;startup&gt;\name.sql, splits it on "GO" plus CRLF and runs each chunk on a new
    ''' connection of its own. Only the first failing chunk is shown in a message box. The result is
    ''' True when at least one chunk succeeded, and False when the file is missing or the connection
    ''' fails.
    ''' </summary>
    Public Function ExecuteSql(sqlFileName As String, Optional TableName As String = Nothing) As Boolean
        Dim TReadFile As String = Application.StartupPath & "\" & sqlFileName & ".sql"
        If Not IO.File.Exists(TReadFile) Then Return False
        Dim bShowErr As Boolean = True
        Dim bIsOK As Boolean = False
        Dim tf As IO.StreamReader = IO.File.OpenText(TReadFile)
        TReadFile = tf.ReadToEnd()
        tf.Close()
        If IsNothing(TableName) Then TableName = sqlFileName
        If Not sqlFileName = TableName Then
            ' Template text is renamed, e.g. sqlFileName "FR_M_Note" with TableName "FR_M_NoteA"
            ' turns every "FR_M_NoteX" into "FR_M_NoteA".
            TReadFile = Replace(TReadFile, sqlFileName & "X", TableName)
        End If
        ' The text compare also matches "go"; a last GO with no line break after it stays inside
        ' the final chunk.
        Dim qls() As String = Split(TReadFile, "GO" & vbCrLf, , vbTextCompare)
        Dim cn As New SqlClient.SqlConnection
        If Not OpenMsSqlConn(cn) Then Return False
        For i = 0 To qls.Length - 1
            ' Chunks of five characters or fewer, such as blank lines between GO separators, are
            ' skipped.
            If qls(i).Length > 5 Then
                Try
                    Dim cmd As New SqlClient.SqlCommand(qls(i), cn)
                    cmd.ExecuteNonQuery()
                    bIsOK = True
                Catch ex As Exception
                    If bShowErr Then MessageBox.Show(ex.Message & vbCrLf & "----->>" & vbCrLf & qls(i))
                    bShowErr = False
                End Try
            End If
        Next
        ' The connection was made here, so it is closed and disposed here.
        CloseSqlConn(cn)
        Return bIsOK
    End Function

    ''' <summary>
    ''' e is indexed late-bound: e(0) is the machine id, e(1) the location text. Failures go to the
    ''' log only.
    ''' </summary>
    Public Sub SaveLocation(e As Object)
        If Not OpenMsSqlConn(cn2) Then Exit Sub
        Try
            Dim SqlStr As String = "INSERT INTO FR_M_Locat(MID,DT,Location) VALUES (@MID,GETDATE(),@Location)"
            Dim cmd As New SqlClient.SqlCommand(SqlStr, cn2)
            cmd.Parameters.AddWithValue("@MID", e(0).ToString)
            ' Appending "" turns a Nothing location into an empty string.
            cmd.Parameters.AddWithValue("@Location", e(1) & "")
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            WriteLog("保存地理位置", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Subitem positions inside each AllMcuDa item; every reader and writer of machine data indexes
    ''' by these.
    ''' </summary>
    Public Enum AllMcuDaType
        LVMcuGN = 0            '// 分组
        LVMcuId = 1            '// 编号
        LVMcuIp = 2            '// IP地址
        LVMcuPort = 3          '// 端口
        LVMcuAddr = 4          '// 通讯地址
        LVMcuDate = 5          '// 投运日期
        LVMcuSN = 6            '// 出厂编号
        LVMcuPlace = 7         '// 安装地点
        LVMcuTableNa = 8       '// 数据表名
        LVMcuGID = 9           '// GatherID 通讯地址
        LVMcuLocat = 10        '// 最近一次的地理位置,电池电量,信号值等
    End Enum
    Public Delegate Sub Invoke_McuDa(LVitm As ListViewItem)
    ''' <summary>
    ''' Indexed directly by machine id, slots 0 to 32767; an empty slot means the machine is
    ''' unknown.
    ''' </summary>
    Public AllMcuDa(32767) As ListViewItem
    ''' <summary>
    ''' The table name comes from the global Server/NoteTable setting when that is longer than one
    ''' character, otherwise from the machine's own item. The setting is cached in a Static after
    ''' the first call. A name "base&amp;format" appends x formatted by format, e.g.
    ''' "FR_M_Note&amp;yyyyMM" gives FR_M_Note followed by the record's year and month. A name with
    ''' no "&amp;" is used as is, and errors return "".
    ''' </summary>
    Private Function getNoteTableName(McuId As UInt16, x As DateTime) As String
        Static NoteTable As String
        Try
            If NoteTable Is Nothing Then NoteTable = RWStr2INI("Server", "NoteTable")
            Dim name As String
            If NoteTable.Length > 1 Then
                name = NoteTable
            Else
                name = AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuTableNa).Text
            End If
            ' The added "&" guarantees a second element even when the name has none.
            Dim ty As String() = Split(name & "&", "&")
            '-- 0:标识 1:%Y%m 或其他后缀 注意时间格式要与磁盘一致
            If ty(1).Length = 0 Then
                ty(1) = ty(0)
            Else
                ty(1) = ty(0) & x.ToString(ty(1))
            End If
            Return ty(1)
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds extra SQL for one record from the Extensions/LineTable2 template, filling in machine
    ''' id, card and time. The template is parsed only while EnEx is 0; the caller keeps EnEx in a
    ''' Static, so parsing happens once. The parsed pieces stay in the Static arrays, and each call
    ''' overwrites only the value slots.
    ''' </summary>
    Private Function IntoExTable(McuID As UInt16, Card As String, t As DateTime, ByRef EnEx As Byte) As String
        Static AllIdx(2) As Byte
        Static di As String() '数组是 One To Many，多下标对应到一个数据
        If EnEx = 0 Then
            SetExTable(AllIdx, di)
            EnEx = CByte(IIf(di(0) = "", 2, 1))                '//0:未定义 1:进 2:出
        End If
        ' An index of 0 means the marker was not found; the value fills the empty slot just before
        ' its marker.
        If AllIdx(0) > 0 Then di(AllIdx(0)) = " '" & McuID.ToString & "' "
        If AllIdx(1) > 0 Then di(AllIdx(1)) = " '" & Card.ToString & "' "
        If AllIdx(2) > 0 Then di(AllIdx(2)) = " '" & t.ToString("yyyy-MM-dd HH:mm:ss") & "' "
        Dim exSql As String = ""
        For i As Byte = 0 To di.Length - 1
            exSql &= di(i)
        Next
        Return exSql
    End Function
    ''' <summary>
    ''' Every " $" is doubled so each marker gets an empty slot before it. For example, "select
    ''' $McId as m" becomes "select $ $mcid as m" and splits into "select", "" and "mcid as m". The
    ''' marker segment becomes " as m" and slot 1 is recorded for the id. The whole template is
    ''' lowercased, its literals included.
    ''' </summary>
    Private Sub SetExTable(ByRef DaIdx() As Byte, ByRef ListIdx() As String)
        Dim ty As String = RWStr2INI("Extensions", "LineTable2")
        ' ",$" gets a space first so markers after a comma are also split.
        ty = LCase(Replace(ty, ",$", ", $"))
        ty = Replace(ty, " $", " $ $")
        Dim ty2() As String = Split(ty, " $")
        ' Segment 0 is fixed text before the first marker and is never a marker.
        For i As Byte = 1 To ty2.Length - 1
            ty = Split(ty2(i), " as ", 2)(0)
            Select Case ty
                Case "mcid"
                    ty2(i) = " as " & Split(ty2(i), " as ", 2)(1)
                    DaIdx(0) = CByte(i - 1)
                Case "cardno"
                    ty2(i) = " as " & Split(ty2(i), " as ", 2)(1)
                    DaIdx(1) = CByte(i - 1)
                Case "datetime"
                    ty2(i) = " as " & Split(ty2(i), " as ", 2)(1)
                    DaIdx(2) = CByte(i - 1)
            End Select
        Next
        ListIdx = ty2
    End Sub
    ''' <summary>
    ''' Queue of received record packets, oldest at index 1 (Collection is one-based). Each item is
    ''' an array: (0) the frame bytes, while (1) and (2) are passed on to UdpSend with the reply.
    ''' Access is under SyncLock on the collection.
    ''' </summary>
    Public KQNoteList As New Collection
    Public cmdNew(32767) As Byte
    ''' <summary>
    ''' Each packet gets two tries; two failures in a row stop draining and leave that packet at the
    ''' head for a later call.
    ''' </summary>
    Public Sub addNewNote()
        Do While KQNoteList.Count > 0
            If Not ExpOneNotePacket() Then
                If Not ExpOneNotePacket() Then
                    Return
                End If
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Stores the oldest record packet of KQNoteList (a terminal's F2 frame, laid out at the top
    ''' of Socket1Thread.UdpS1_Event) in the record table, shows each new record, keeps the record
    ''' pointer and acknowledges to the terminal. False keeps the packet for a retry.
    ''' </summary>
    Private Function ExpOneNotePacket() As Boolean
        ' Kept across calls so the LineTable2 template is parsed only once.
        Static NoteExEn As Byte
        Dim pk As Object
        SyncLock KQNoteList
            If KQNoteList.Count = 0 Then Return True
            ' Peeked, not removed: the packet leaves the queue only after it is fully stored, so a
            ' failure keeps it.
            pk = KQNoteList(1)
        End SyncLock
        Dim bg() As Byte = pk(0)
        ' Id is little-endian in bytes 2–3, e.g. 34h, 12h gives 1234h = 4660.
        Dim McuId As UInt16 = bg(3) * 256 + bg(2)
        Try
            If Not OpenMsSqlConn(cn2) Then Return False
            ' Address of the packet's first record, 24-bit little-endian in bytes 4–6.
            Dim firstAddr As Integer = bg(4) + bg(5) * 256 + bg(6) * 65536
            ' -2 (tempMcuId) or -3 (unknown, removed or unreadable) is below every address, so all
            ' records count as new.
            Dim lastAddr As Integer = McuNoteAddr(McuId)
            ' bg(1) is the record count; each record is 11 bytes from offset 7: card (4), time
            ' (6), Tg (1).
            For i As Integer = 0 To bg(1) - 1
                ' Records up to the stored pointer were stored before: a resent packet.
                If firstAddr + i <= lastAddr Then Continue For
                Dim o As Integer = 7 + i * 11
                ' Card is big-endian: bytes 00 01 02 03 give 65536 + 512 + 3 = 66051.
                Dim CardNo As UInt32 = CUInt(bg(o)) * 16777216UI + CUInt(bg(o + 1)) * 65536UI + CUInt(bg(o + 2)) * 256UI + bg(o + 3)
                ' The time is yy MM dd HH mm ss, each byte's hex digits being the decimal digits.
                Dim dt As New DateTime(2000 + CInt(Hex(bg(o + 4))), CInt(Hex(bg(o + 5))), CInt(Hex(bg(o + 6))), CInt(Hex(bg(o + 7))), CInt(Hex(bg(o + 8))), CInt(Hex(bg(o + 9))))
                Dim tg As Integer = bg(o + 10)
                Dim tn As String = getNoteTableName(McuId, dt)
                If tn.Length = 0 Then tn = "FR_M_Note"
                Dim cmd As New SqlClient.SqlCommand("INSERT INTO [" & tn & "] (MID, Card, DT, Tg) VALUES (@MID, @Card, @DT, @Tg)", cn2)
                cmd.Parameters.AddWithValue("@MID", CInt(McuId))
                cmd.Parameters.AddWithValue("@Card", CardNo.ToString)
                cmd.Parameters.AddWithValue("@DT", dt)
                cmd.Parameters.AddWithValue("@Tg", tg)
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As SqlClient.SqlException When ex.Number = 208
                    ' A monthly table that does not exist yet is made from its X template.
                    ExecuteSql(Split(NoteTableTemplate(McuId), "&")(0), tn)
                    cmd.ExecuteNonQuery()
                End Try
                ' Runs after the main insert for every stored record; a blank result adds nothing.
                Dim exSql As String = IntoExTable(McuId, CardNo.ToString, dt, NoteExEn)
                If exSql.Trim.Length > 0 Then
                    Dim cmdEx As New SqlClient.SqlCommand(exSql, cn2)
                    cmdEx.ExecuteNonQuery()
                End If
                ' The pointer moves only past records actually stored.
                lastAddr = firstAddr + i
                MainForm.BeginInvoke(New dl_ShowNewNote(AddressOf MainForm.ShowNewNote), McuId, CardNo, dt, tg)
            Next
            ' This also runs when every record was skipped with a non-negative pointer, so a
            ' resent packet is acknowledged again. With a negative pointer and no new record,
            ' nothing is saved or sent.
            If lastAddr >= 0 Then
                McuNoteAddr(McuId) = lastAddr
                Dim cmdA As New SqlClient.SqlCommand("UPDATE FR_M_McList SET nAddr = @nAddr, DT = GETDATE() WHERE MID = @MID", cn2)
                cmdA.Parameters.AddWithValue("@nAddr", lastAddr)
                cmdA.Parameters.AddWithValue("@MID", CInt(McuId))
                cmdA.ExecuteNonQuery()
                UdpSend(ReplyMcu(McuId, lastAddr), pk(1), pk(2))
            End If
            SyncLock KQNoteList
                KQNoteList.Remove(1)
            End SyncLock
            Return True
        Catch ex As Exception
            WriteLog("保存记录(" & McuId.ToString & ")", ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>The machine's record table name as set, before the date is applied.</summary>
    Private Function NoteTableTemplate(McuId As UInt16) As String
        Dim name As String = RWStr2INI("Server", "NoteTable")
        If name.Length > 1 Then Return name
        Return AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuTableNa).Text
    End Function
    ''' <summary>Shows a machine's item in frmKQ's list, on the form's thread.</summary>
    Private Sub ShowMcu(itm As ListViewItem)
        Try
            ' A clone goes to the form's thread, so this thread can keep changing the original in
            ' AllMcuDa.
            MainForm.BeginInvoke(New Invoke_McuDa(AddressOf MainForm.UpMcuList), itm.Clone)
        Catch ex As Exception
            WriteLog("机器列表刷新", ex.Message)
        End Try
    End Sub
    ''' <summary>Adds a machine to the list or changes it; an empty Ip keeps its address.</summary>
    Public Sub UpdateMcuList(GName As String, MID As UInt16, Ip As String, Port As Integer, nAddr As Integer, SN As String, Place As String, TableName As String, GId As Integer)
        Dim itm As ListViewItem = AllMcuDa(MID)
        ' A missing item or one marked removed (negative port) is rebuilt as offline: port "0",
        ' image 4, red, the same look fallMcuList gives.
        If itm Is Nothing OrElse CInt(itm.SubItems(AllMcuDaType.LVMcuPort).Text) < 0 Then
            itm = New ListViewItem(New String() {"", MID.ToString, "", "0", "", "", "", "", "", "", ""}, 4)
            itm.Name = "K_" & MID.ToString
            itm.ForeColor = Color.Red
        End If
        itm.SubItems(AllMcuDaType.LVMcuGN).Text = GName
        ' An empty Ip leaves both address and port as they were.
        If Ip.Length > 0 Then
            itm.SubItems(AllMcuDaType.LVMcuIp).Text = Ip
            itm.SubItems(AllMcuDaType.LVMcuPort).Text = Port.ToString
        End If
        itm.SubItems(AllMcuDaType.LVMcuAddr).Text = nAddr.ToString
        itm.SubItems(AllMcuDaType.LVMcuSN).Text = SN
        itm.SubItems(AllMcuDaType.LVMcuPlace).Text = Place
        itm.SubItems(AllMcuDaType.LVMcuTableNa).Text = TableName
        itm.SubItems(AllMcuDaType.LVMcuGID).Text = GId.ToString
        AllMcuDa(MID) = itm
        ShowMcu(itm)
    End Sub
    ''' <summary>Takes a machine off the list: a negative port marks it removed.</summary>
    Public Sub delMcuList(MID As UInt16)
        ' Leaves OnLineLists first, even when the machine has no item.
        UpMcuLastTime(MID, False)
        If AllMcuDa(MID) Is Nothing Then Exit Sub
        ' A port of -1 makes McuNoteAddr return -3 and makes UpdateMcuList rebuild the item.
        AllMcuDa(MID).SubItems(AllMcuDaType.LVMcuPort).Text = "-1"
        ShowMcu(AllMcuDa(MID))
    End Sub
    ''' <summary>Marks a machine offline and takes it off OnLineLists.</summary>
    Public Sub fallMcuList(MID As UInt16)
        UpMcuLastTime(MID, False)
        If AllMcuDa(MID) Is Nothing Then Exit Sub
        AllMcuDa(MID).SubItems(AllMcuDaType.LVMcuIp).Text = ""
        AllMcuDa(MID).SubItems(AllMcuDaType.LVMcuPort).Text = "0"
        AllMcuDa(MID).ImageIndex = 4
        AllMcuDa(MID).ForeColor = Color.Red
        ShowMcu(AllMcuDa(MID))
    End Sub
    Public Delegate Sub dl_ShowNewNote(McuId As UInt16, CardNo As UInt32, dt As DateTime, tg As Integer)
    Public Delegate Function dl_ReIntInvoke() As Integer
    Public Delegate Sub dl_Invoke()
    Public Delegate Sub dl_ReInvoke(msg As Object)
    Public Structure IpAndPort
        Public Ip As String
        Public Port As Integer
    End Structure
    ''' <summary>
    ''' A missing item throws and yields "" and 0; the port text is converted implicitly.
    ''' </summary>
    Function getMcuIpPort(McuId As UInt16) As IpAndPort
        Dim ipPort As New IpAndPort
        Try
            ipPort.Ip = AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuIp).Text
            ipPort.Port = AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuPort).Text
        Catch ex As Exception
            ipPort.Ip = ""
            ipPort.Port = 0
        End Try
        Return ipPort
    End Function
    Public Structure usAddrPacket
        Public Ip As String
        Public Port As Integer
        Public t As DateTime
        Public Mid As Int16
    End Structure
    ''' <summary>
    ''' McuNoteAddr returns -2 for this id, so ExpOneNotePacket stores all of its records.
    ''' </summary>
    Public tempMcuId As Short
    Public toPort As Integer
    ''' <summary>
    ''' The record pointer lives as text in the LVMcuAddr subitem. A McuSN longer than one character
    ''' must match the stored serial. On reading, a stored serial equal to the id padded to six
    ''' digits also matches, e.g. id 42 with "000042". Reads return -3 for a missing, removed or
    ''' mismatched machine or on error, and writes are then ignored.
    ''' </summary>
    Public Property McuNoteAddr(McuId As UInt16, Optional McuSN As String = "") As Integer
        Set(value As Integer)
            Try
                If Not IsNothing(AllMcuDa(McuId)) Then
                    If McuSN.Length > 1 Then
                        If AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuSN).Text = McuSN Then
                            AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuAddr).Text = value
                        End If
                    Else
                        AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuAddr).Text = value
                    End If
                End If
            Catch ex As Exception
            End Try
        End Set
        Get
            Try
                If McuId = tempMcuId Then Return -2
                If Not IsNothing(AllMcuDa(McuId)) Then
                    ' The subitem text is compared with 0 numerically through implicit conversion.
                    If AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuPort).Text < 0 Then Return -3
                    If McuSN.Length > 1 Then
                        If AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuSN).Text = McuSN Or
                            AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuSN).Text = McuId.ToString.PadLeft(6, "0") Then
                            Return AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuAddr).Text
                        End If
                    Else
                        Return AllMcuDa(McuId).SubItems(AllMcuDaType.LVMcuAddr).Text
                    End If
                End If
            Catch ex As Exception
            End Try
            Return -3
        End Get
    End Property
    ''' <summary>
    ''' Keyed by the id as text; each value is {id, time last seen}.
    ''' </summary>
    Public OnLineLists As New Collection
    Private OnLineLists_Lock As New Object
    Private WeiXinDa_Lock As New Object
    ''' <summary>
    ''' Removing first and then adding refreshes the time; bAdd False only removes. Leaving by Exit
    ''' Sub inside SyncLock still releases the lock.
    ''' </summary>
    Public Sub UpMcuLastTime(McuId As UInt16, bAdd As Boolean)
        SyncLock OnLineLists_Lock
            Try
                ' 只有已有的ID才能移走
                OnLineLists.Remove(McuId.ToString)
            Catch ex As Exception
            End Try
            If Not bAdd Then
                Exit Sub
            End If
            Try
                OnLineLists.Add({McuId, Now}, McuId.ToString)
            Catch ex As Exception
                WriteLog("刷新机器在线时间(" & McuId.ToString & ")", ex.Message)
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Creates the connection into the caller's variable when it is Nothing, or reopens it when
    ''' Closed. Any other state is left as it is. A missing or too-short setting is replaced by a
    ''' local integrated-security string, which is also written to the INI file. Failures are logged
    ''' and return False.
    ''' </summary>
    Public Function OpenMsSqlConn(ByRef cn As SqlClient.SqlConnection) As Boolean
        Try
            If sqlConnStr Is Nothing Then
                sqlConnStr = RWStr2INI("Server", "DatabaseConnection")
                If sqlConnStr.Length < 2 Then
                    sqlConnStr = "Data Source=(Local);Initial Catalog=MCU;Persist Security Info=True;Integrated Security=SSPI;"
                    RWStr2INI("Server", "DatabaseConnection", sqlConnStr, True)
                End If
            End If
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
            WriteLog("打开SQL数据库连接", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Late-bound on Object; with bDel the ByRef copy-back sets the caller's variable, e.g. cn2, to
    ''' Nothing, so the next OpenMsSqlConn makes a new connection. Errors, including a Nothing cn,
    ''' are swallowed.
    ''' </summary>
    Public Sub CloseSqlConn(ByRef cn As Object, Optional bDel As Boolean = True)
        Try
            If ConnectionState.Closed <> cn.State Then
                cn.Close()
            End If
            If bDel Then
                cn.Dispose()
                cn = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Thread entry: Application.Run gives this thread a message loop on a hidden form and blocks
    ''' until that form closes, then closes the shared connections.
    ''' </summary>
    Public Sub DataSaveTh()
        Try
            Threading.Thread.CurrentThread.Name = "记录数处理"
            Threading.Thread.CurrentThread.IsBackground = True
            DataThread = New Form
            DataThread.Name = "DataThread"
            DataThread.Opacity = 0
            DataThread.ShowInTaskbar = False
            DataThread.WindowState = FormWindowState.Minimized
            Application.Run(DataThread)
            CloseSqlConn(cn2)
            CloseSqlConn(cn3)
        Catch ex As Exception
            WriteLog("记录数处理", ex.Message)
        End Try
        DataThread = Nothing
    End Sub
    ''' <summary>
    ''' DataThread is set only while DataSaveTh's loop runs; closing it ends that loop.
    ''' </summary>
    Public Sub Close_DataTh()
        DataThread.Close()
    End Sub
    Public SetupData As SetupMcu
    ''' <summary>
    ''' Thread entry that builds SetupMcu on this thread, sets both controls to ConnectMode 1 and
    ''' sends them their codes before the hidden form's loop starts. SetupData returns to Nothing
    ''' when the loop ends.
    ''' </summary>
    Public Sub AutoUpdateData()
        Try
            Threading.Thread.CurrentThread.Name = "检测数据库更新"
            Threading.Thread.CurrentThread.IsBackground = True
            SetupData = New SetupMcu
            SetupData.AxKQJ1.ConnectMode = 1
            SetupData.AxKQJ1.SendUserCode("#00-00-1")
            SetupData.AxKQJ2.ConnectMode = 1
            SetupData.AxKQJ2.SendUserCode("#00-00-1")
            SetupData.AxKQJ2.SendUserCode("#00-02-1")
            SetupData.Opacity = 0
            SetupData.ShowInTaskbar = False
            SetupData.WindowState = FormWindowState.Minimized
            Application.Run(SetupData)
        Catch ex As Exception
            WriteLog("检测数据库更新线程", ex.Message)
        End Try
        SetupData = Nothing
    End Sub

End Module
