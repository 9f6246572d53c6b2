''' <summary>
''' Builds and checks the byte frames exchanged with the controllers. Each command function writes
''' its frame as a hex string and passes it to FormatSendData. FormatSendData turns the string into
''' bytes, prefixes a six-character password, stamps the header, length and a rolling counter, and
''' appends the CRC from CRC16. InputReply builds reply frames from a received frame, and MakeCmdId
''' turns three bytes of a frame plus the peer's Ip and Port into a text key. CmdNum is module
''' state, so every frame FormatSendData builds advances the same counter.
''' </summary>
Module FRMcuCMD

    Private CmdNum As Byte
    ''' <summary>
    ''' CRC-16 with initial value &amp;HFFFF and reflected polynomial &amp;HA001 over buf(StaV) to
    ''' buf(EndV) inclusive. Callers store it low byte first, so &amp;H1234 is written as &amp;H34
    ''' then &amp;H12.
    ''' </summary>
    Public Function CRC16(ByRef buf() As Byte, ByVal StaV As Integer, ByVal EndV As Integer) As Integer
        Dim i, j As Short
        CRC16 = &HFFFF

        For i = StaV To EndV
            CRC16 = CRC16 Xor buf(i)
            For j = 0 To 7
                If (CRC16 And &H1) > 0 Then
                    CRC16 = (CRC16 \ 2) Xor &HA001
                Else
                    CRC16 = CRC16 \ 2
                End If
            Next
        Next

    End Function

    ''' <summary>
    ''' Reply frame length is srcbuf(11) bytes, but never less than 8. Bytes 1 to 5 are copied from
    ''' srcbuf(9) to srcbuf(13), and byte 2 is then overwritten with ErrNo. Data fills bytes 6
    ''' onward, truncated to leave the last two bytes for the CRC over everything before them.
    ''' </summary>
    Public Function InputReply(ByRef srcbuf() As Byte, ByRef dabuf() As Byte, ByVal ErrNo As Byte) As Byte()
        Dim tCrc As Integer
        Dim reBuf() As Byte
        ReDim reBuf(IIf(srcbuf(11) - 1 < 7, 7, srcbuf(11) - 1))
        reBuf(0) = &HF6
        Array.Copy(srcbuf, 9, reBuf, 1, 5)
        tCrc = IIf(dabuf.Length <= reBuf.Length - 8, dabuf.Length, reBuf.Length - 8)
        If tCrc > 0 Then Array.Copy(dabuf, 0, reBuf, 6, tCrc)
        reBuf(2) = ErrNo
        tCrc = CRC16(reBuf, 0, reBuf.Length - 3)
        reBuf(reBuf.Length - 2) = tCrc Mod 256
        reBuf(reBuf.Length - 1) = Int(tCrc / 256)
        Return reBuf
    End Function

    ''' <summary>
    ''' reCmd reads bytes 5, 1 and 4; otherwise it reads bytes 13, 9 and 12, the same positions
    ''' shifted by eight. The three bytes form one hex number, shown in decimal: 01 02 03 gives
    ''' 66051, joined to Ip and Port with underscores. Any error returns "".
    ''' </summary>
    Public Function MakeCmdId(ByRef cmdbuf() As Byte, ByVal Ip As String, ByVal Port As Integer, ByVal reCmd As Boolean) As String
        Try
            Dim t1 As Integer
            If reCmd Then
                t1 = "&H" + Hex(cmdbuf(5)).PadLeft(2, "0") + Hex(cmdbuf(1)).PadLeft(2, "0") + Hex(cmdbuf(4)).PadLeft(2, "0")
            Else
                t1 = "&H" + Hex(cmdbuf(13)).PadLeft(2, "0") + Hex(cmdbuf(9)).PadLeft(2, "0") + Hex(cmdbuf(12)).PadLeft(2, "0")
            End If
            MakeCmdId = t1.ToString + "_" + Ip + "_" + Port.ToString
        Catch ex As Exception
            MakeCmdId = ""
        End Try
    End Function
    '   开始字节标志与长度！！！！
    Public Function FormatSendData(ByVal HexData As String, Optional ByVal ConnPwd As String = "000000") As Byte()
        Dim i As Integer
        Dim idx As Short
        Dim sendBuf() As Byte

        If ConnPwd.Length > 0 Then
            If ConnPwd.Length <> 6 Then ConnPwd.PadRight(6, Chr(0))
            ' Buffer = 6 password bytes + one byte per hex pair + 2 CRC bytes.
            ReDim sendBuf(6 + HexData.Length \ 2 + 2 - 1)
            System.Text.Encoding.ASCII.GetBytes(ConnPwd).CopyTo(sendBuf, 0)
            idx = 6
        Else
            ReDim sendBuf(HexData.Length \ 2 + 2 - 1)
            idx = 0
        End If
        ' TestMcu's 20 hex digits give 10 bytes in an 18-byte buffer. Byte idx+4 becomes 18-6-2 =
        ' 10 and byte idx+6 becomes the counter, replacing those positions in the hex string.
        For i = idx To sendBuf.Length - 2 - 1
            sendBuf(i) = "&H" + Mid(HexData, (i - idx) * 2 + 1, 2)
        Next
        ' Counter runs 1 to 127 and then wraps to 0.
        CmdNum = (CmdNum + 1) Mod 128
        sendBuf(idx) = &HFE
        sendBuf(idx + 1) = &HFE
        sendBuf(idx + 2) = &H10
        sendBuf(idx + 4) = sendBuf.Length - idx - 2
        sendBuf(idx + 6) = CmdNum
        ' The CRC skips the password and the two &HFE bytes.
        i = CRC16(sendBuf, idx + 2, sendBuf.Length - 2 - 1)
        sendBuf(sendBuf.Length - 2) = i Mod 256
        sendBuf(sendBuf.Length - 1) = Int(i / 256)
        Return sendBuf

    End Function
    '——测试指令
    Public Function TestMcu(ByVal McuID As Integer) As Byte()

        TestMcu = FormatSendData("FEFE10" + Hex(McuID Mod 256).PadLeft(2, "0") + "0A08084A0000", "000000")

    End Function
    '——时间修改
    Public Function UpdateMcuTime(ByVal McuID As Integer) As Byte()
        Dim tCmdText As String
        ' Two digits per byte for seconds, minutes, hour, day, month, "0" plus the weekday with
        ' Monday as 1, and the two-digit year, so the decimal digits are sent as the byte values
        ' they spell in hex.
        tCmdText = Format(Now, "ssmmHHddMM") + "0" + CStr(Weekday(Today(), FirstDayOfWeek.Monday)) + Format(Now, "yy")
        tCmdText = "FEFE10" + Hex(McuID Mod 256).PadLeft(2, "0") + "1000005407" + tCmdText
        UpdateMcuTime = FormatSendData(tCmdText, "000000")
    End Function
    '——补传指令，小于后移，大于前补',等于清除
    Public Function ReplyMcu(ByVal McuID As Integer, ByVal lastAddr As Integer, Optional ByVal Mode As Integer = 14) As Byte()
        Dim tbuf As String
        tbuf = Hex(lastAddr).PadLeft(6, "0")
        ' Reverses the three address bytes, so &H012345 is sent as 45 23 01.
        tbuf = Mid(tbuf, 5, 2) + Mid(tbuf, 3, 2) + Mid(tbuf, 1, 2)
        tbuf = "FEFE10" + Hex(McuID Mod 256).PadLeft(2, "0") + "0C08004A" + tbuf + Hex(Mode).PadLeft(2, "0")
        ReplyMcu = FormatSendData(tbuf, "000000")
    End Function
    '——写名单
    Public Function CardEnrolToMcu(ByVal McuID As Integer, ByVal CardID As String, Optional ByVal tName As String = "", Optional ByVal DoorGroupA As Integer = 0, Optional ByVal DoorGroupB As Integer = 0, Optional ByVal InfoGroup As Integer = 0, Optional ByVal SpMid As Integer = 0, Optional ByVal dtid As Byte = 0) As Byte()
        Dim tBufHex, tNam As String
        Dim Tcode() As Byte
        Dim i As Short
        tNam = ""
        ' Uses the system default ANSI code page, one hex pair per byte.
        Tcode = System.Text.Encoding.Default.GetBytes(tName)
        For i = 0 To Tcode.Length - 1

            tNam = tNam + Hex(Tcode(i)).PadLeft(2, "0")
        Next

        If SpMid > 0 Then
            ' IDs of 32 and above also insert a &H09 byte before the name.
            tNam = Hex(SpMid).PadLeft(2, "0") & IIf(SpMid < 32, "", "09") & tNam
        End If

        tBufHex = Hex(CLng(CardID)).PadLeft(8, "0")
        ' Each door group is kept to one hex digit (Mod 16) and InfoGroup to one byte (Mod 256).
        tBufHex = tBufHex + Hex(DoorGroupA Mod 16) + Hex(DoorGroupB Mod 16) + Hex(InfoGroup Mod 256).PadLeft(2, "0")
        tBufHex = "FEFE10" + Hex(McuID Mod 256).PadLeft(2, "0") + "0000184580" + Hex(dtid).PadLeft(2, "0") + tBufHex + tNam + "0000"
        CardEnrolToMcu = FormatSendData(tBufHex, "000000")

    End Function

    ''' <summary>
    ''' Same text encoding as CardEnrolToMcu; the trailing "0000" adds two zero bytes before the CRC
    ''' that FormatSendData appends.
    ''' </summary>
    Public Function SendTextToMcu(ByVal McuID As Integer, ByVal text As String) As Byte()
        Dim tBufHex, tNam As String
        Dim Tcode() As Byte
        Dim i As Short

        tNam = ""
        Tcode = System.Text.Encoding.Default.GetBytes(text)
        For i = 0 To Tcode.Length - 1

            tNam = tNam + Hex(Tcode(i)).PadLeft(2, "0")
        Next

        tBufHex = "FEFE10" + Hex(McuID Mod 256).PadLeft(2, "0") + "0000364C06000402" + tNam + "0000"
        SendTextToMcu = FormatSendData(tBufHex, "000000")
    End Function
End Module
