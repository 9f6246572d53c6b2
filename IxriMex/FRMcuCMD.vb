''' <summary>
''' Builds and checks byte frames for a device protocol. Command helpers write a hex string that
''' starts with FE FE 10 and the low byte of the target id. FormatSendData turns that string into
''' bytes, optionally puts a six-character password in front, stamps the length byte and a rolling
''' sequence byte, and appends a CRC16 low byte first. InputReply builds a response frame from a
''' received buffer, and MakeCmdId derives a lookup key from the peer address and port. The counter
''' myid is shared by every FormatSendData call in this module.
''' </summary>
Module FRMcuCMD
    Public RegModeVal As Byte
    Public ReplyVal As Byte = 30
    Public Function CRC16(ByRef buf() As Byte, ByVal StaV As Integer, ByVal EndV As Integer) As Integer
        Dim nData As Short
        Dim i As Short
        Dim wCrc As Integer

        ' CRC-16 with start value FFFF and reflected polynomial A001 (the Modbus form), run over
        ' buf(StaV) to buf(EndV) inclusive; dividing by 2 acts as a right shift because the value
        ' stays within 16 bits.
        wCrc = &HFFFF
        For nData = StaV To EndV
            wCrc = wCrc Xor buf(nData)
            For i = 0 To 7
                If (wCrc And &H1) > 0 Then
                    wCrc = (wCrc \ &H2) Xor &HA001
                Else
                    wCrc = wCrc \ &H2
                End If
            Next i
        Next
        Return wCrc
    End Function

    Public Function toHexStr(ByRef bg() As Byte, Optional ByVal sp As String = "") As String
        Dim s As String
        Dim i As Short
        Dim len As Short

        ' bg must hold at least one byte; {1, 171} with sp " " gives "01 AB".
        s = Hex(bg(0)).PadLeft(2, "0")
        len = bg.Length - 1
        For i = 1 To len
            s = s & sp & Hex(bg(i)).PadLeft(2, "0")
        Next
        Return s
    End Function

    Public Function InputReply(ByRef srcbuf() As Byte, ByRef dabuf() As Byte, ByVal ErrNo As Byte) As Byte()
        Dim DataLen As Integer
        Dim crc As Integer
        ' The frame is srcbuf(11) bytes long but never shorter than 8; srcbuf(11) = 5 gives 8
        ' bytes.
        Dim myCmd(IIf(srcbuf(11) - 1 < 7, 7, srcbuf(11) - 1)) As Byte

        myCmd(0) = &HF6
        Array.Copy(srcbuf, 9, myCmd, 1, 5)
        ' The payload is clipped to length minus 8, so with its start at offset 6 it ends just
        ' before the two CRC bytes.
        DataLen = IIf(dabuf.Length <= myCmd.Length - 8, dabuf.Length, myCmd.Length - 8)
        If DataLen > 0 Then
            Array.Copy(dabuf, 0, myCmd, 6, DataLen)
        End If
        ' This replaces the byte copied from srcbuf(10).
        myCmd(2) = ErrNo
        ' The CRC covers every byte except the last two, where it is stored low byte first.
        crc = CRC16(myCmd, 0, myCmd.Length - 3)
        myCmd(myCmd.Length - 2) = crc Mod 256
        myCmd(myCmd.Length - 1) = Int(crc / 256)
        Return myCmd
    End Function

    Public Function MakeCmdId(ByRef cmdbuf() As Byte, ByVal Ip As String, ByVal Port As Integer, ByVal reCmd As Boolean) As String
        Try
            ' The two layouts read the same fields, with the offsets of the second eight higher;
            ' bytes 01, 02, 03 give &H010203 = 66051, so the key is "66051_ip_port". Any error
            ' returns "".
            If reCmd Then
                MakeCmdId = CInt("&H" & Hex(cmdbuf(5)).PadLeft(2, "0") & Hex(cmdbuf(1)).PadLeft(2, "0") & Hex(cmdbuf(4)).PadLeft(2, "0"))
            Else
                MakeCmdId = CInt("&H" & Hex(cmdbuf(13)).PadLeft(2, "0") & Hex(cmdbuf(9)).PadLeft(2, "0") & Hex(cmdbuf(12)).PadLeft(2, "0"))
            End If
            MakeCmdId = MakeCmdId.ToString() + "_" + Ip + "_" + Port.ToString()
        Catch ex As Exception
            MakeCmdId = ""
        End Try
    End Function

    Private myid As Byte
    Public Function FormatSendData(ByVal HexData As String, Optional ByVal ConnPwd As String = "000000") As Byte()
        Dim desData() As Byte
        Dim Lst As Integer
        Dim i As Integer
        Dim pwdLen As Short

        If ConnPwd.Length > 0 Then
            ' A password shorter than six characters is padded with NUL characters.
            If ConnPwd.Length <> 6 Then ConnPwd = ConnPwd.PadRight(6, Chr(0))
            ' Size is 6 password bytes, plus one byte per hex pair, plus 2 CRC bytes.
            ReDim desData(6 + HexData.Length \ 2 + 2 - 1)
            Text.Encoding.ASCII.GetBytes(ConnPwd).CopyTo(desData, 0)
            pwdLen = 6
        Else
            ReDim desData(HexData.Length \ 2 + 2 - 1)
            pwdLen = 0
        End If
        Lst = desData.Length - 2 - 1
        ' The last two bytes are left for the CRC, so HexData must not include them.
        For i = pwdLen To Lst
            desData(i) = CByte("&H" & Mid(HexData, (i - pwdLen) * 2 + 1, 2))
        Next
        ' Counts 0 to 127 and then wraps.
        myid = (myid + 1) Mod 128
        desData(pwdLen) = &HFE
        desData(pwdLen + 1) = &HFE
        desData(pwdLen + 2) = &H10
        ' The length counts the frame without password and CRC; TestMcu's ten bytes give 0A.
        desData(pwdLen + 4) = desData.Length - pwdLen - 2
        desData(pwdLen + 6) = myid

        ' The CRC skips the password and the FE FE preamble.
        i = CRC16(desData, pwdLen + 2, desData.Length - 2 - 1)
        desData(desData.Length - 2) = i Mod 256
        desData(desData.Length - 1) = Int(i / 256)

        Return desData
    End Function

    Public Function TestMcu(ByVal McuId As UShort) As Byte()
        Dim str As String
        str = "FEFE10" & Hex(McuId Mod 256).PadLeft(2, "0") & "0A08084A0000"
        Return FormatSendData(str)
    End Function

    Public Function UpdateMcuId(ByVal McuId As UShort, ByVal NewID As Integer) As Byte()
        Dim str As String

        ' NewID is appended low byte first.
        str = "FEFE10" & Hex(McuId Mod 256).PadLeft(2, "0") & "0E00E25700000080" & Hex(NewID Mod 256).PadLeft(2, "0") & Hex(NewID \ 256).PadLeft(2, "0")
        Return FormatSendData(str)
    End Function

    Public Function UpdateMcuTime(ByVal McuId As UShort, ByVal tz As Short) As Byte()
        Dim SendStr As String
        Dim nowT As DateTime = Now

        ' If the local whole-hour offset differs from tz, the time is UTC plus tz hours.
        If DateTimeOffset.Now.Offset.Hours <> tz Then nowT = DateAdd(DateInterval.Hour, tz, DateTime.UtcNow)
        ' Writes seconds, minutes, hours, day, month, then 0 with the weekday (Monday = 1), then
        ' the two-digit year, all as decimal digits.
        SendStr = Format(nowT, "ssmmHHddMM") & "0" & Weekday(nowT, vbMonday) & Format(nowT, "yy")
        SendStr = "FEFE10" & Hex(McuId Mod 256).PadLeft(2, "0") & "1000005407" & SendStr
        Return FormatSendData(SendStr)
    End Function

    Public Function ReplyMcu(ByVal McuId As UShort, ByVal lastAddr As Integer, Optional ByVal Mode As Integer = 14) As Byte()
        Dim str As String

        ' A three-byte address reversed to low byte first: &H012345 becomes "452301".
        str = Hex(lastAddr).PadLeft(6, "0")
        str = Mid(str, 5, 2) & Mid(str, 3, 2) & Mid(str, 1, 2)
        str = "FEFE10" & Hex(McuId Mod 256).PadLeft(2, "0") & "0C08004A" & str & Hex(Mode).PadLeft(2, "0")
        Return FormatSendData(str)
    End Function

    Public Function CardEnrolToMcu(ByVal McuId As UShort, ByVal CardID As String, Optional ByVal tName As String = "", Optional ByVal DoorGroupA As Integer = 0, Optional ByVal DoorGroupB As Integer = 0, Optional ByVal InfoGroup As Integer = 0, Optional ByVal SpMid As Integer = 0, Optional ByVal dtid As Byte = 0) As Byte()
        Dim myname As String = ""
        Dim tarr() As Byte
        Dim i As Short
        Dim str, strs As String

        tarr = Text.Encoding.Default.GetBytes(tName)
        For i = 0 To tarr.Length - 1
            myname = myname & Hex(tarr(i)).PadLeft(2, "0")
        Next
        ' SpMid becomes a prefix byte, followed by 09 when SpMid is 32 or more.
        If SpMid > 0 Then myname = Hex(SpMid).PadLeft(2, "0") & IIf(SpMid < 32, "", "09") & myname
        str = Hex(CLng(CardID)).PadLeft(8, "0")
        ' Each door group fills one nibble.
        str = str & Hex(DoorGroupA Mod 16) & Hex(DoorGroupB Mod 16) & Hex(InfoGroup Mod 256).PadLeft(2, "0")
        strs = "FEFE10" & Hex(McuId Mod 256).PadLeft(2, "0") & "0000184580" & Hex(dtid).PadLeft(2, "0") & str & myname & "0000"
        Return FormatSendData(strs)
    End Function

    Public Function SendTextToMcu(ByVal McuId As UShort, ByVal text As String, ByVal row As Byte) As Byte()
        Dim str As String = ""
        Dim tarr() As Byte
        Dim i As Short

        tarr = System.Text.Encoding.Default.GetBytes(text)
        For i = 0 To tarr.Length - 1
            str = str & Hex(tarr(i)).PadLeft(2, "0")
        Next
        ' The row's decimal digit completes the odd-length hex prefix, so row 3 gives the bytes 04
        ' 03.
        str = "FEFE10" & Hex(McuId Mod 256).PadLeft(2, "0") & "0000364C0600040" & row.ToString & str & "0000"
        Return FormatSendData(str)
    End Function

End Module
