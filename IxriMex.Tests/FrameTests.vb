''' <summary>
''' Checks FRMcuCMD's frame helpers and RWStr2INI against fixed bytes. CRC16 must give &amp;H4B37
''' for ASCII 123456789, and TestMcu(5) must be six ASCII zeros, then FE FE 10 05 0A 08, ending with
''' the CRC of byte 8 through the third-last byte, low byte first. InputReply(cmd, {1,2,3}, 7) must
''' be 8 bytes starting F6, 5, 7, with bytes 6-7 holding the CRC of bytes 0-5, and MakeCmdId must
''' match a command (False) to its answer (True). CardEnrolToMcu(5, "123456", "", 1, 2, 3) puts 0,
''' 01 E2 40, &amp;H12, 3 at bytes 16-21. RWStr2INI matches names case-insensitively and gives ""
''' for absent keys.
''' </summary>
Public Class FrameTests
    <Fact>
    Public Sub Crc16IsModbus()
        Dim b As Byte() = Text.Encoding.ASCII.GetBytes("123456789")
        Assert.Equal(&H4B37, FRMcuCMD.CRC16(b, 0, 8))
    End Sub

    <Fact>
    Public Sub AnswerFindsItsCommand()
        Dim cmd As Byte() = FRMcuCMD.TestMcu(5)
        Assert.Equal("000000", Text.Encoding.ASCII.GetString(cmd, 0, 6))
        Assert.Equal(New Byte() {&HFE, &HFE, &H10, 5, 10, 8}, cmd.Skip(6).Take(6).ToArray())
        Assert.Equal(FRMcuCMD.CRC16(cmd, 8, cmd.Length - 3), cmd(cmd.Length - 2) + cmd(cmd.Length - 1) * 256)

        ' The answer is as long as the command asks (8 at least), so the data is capped.
        Dim reply As Byte() = FRMcuCMD.InputReply(cmd, New Byte() {1, 2, 3}, 7)
        Assert.Equal(8, reply.Length)
        Assert.Equal(New Byte() {&HF6, 5, 7}, reply.Take(3).ToArray())
        Assert.Equal(FRMcuCMD.CRC16(reply, 0, 5), reply(6) + reply(7) * 256)
        Assert.Equal(FRMcuCMD.MakeCmdId(cmd, "10.0.0.9", 8788, False), FRMcuCMD.MakeCmdId(reply, "10.0.0.9", 8788, True))
        Assert.Equal("", FRMcuCMD.MakeCmdId(New Byte() {1, 2}, "", 0, False))
    End Sub

    <Fact>
    Public Sub CardEnrolmentCarriesTheDoorGroupsAndTheInfoGroup()
        Dim f As Byte() = FRMcuCMD.CardEnrolToMcu(5, "123456", "", 1, 2, 3)
        Assert.Equal(New Byte() {0, 1, &HE2, &H40, &H12, 3}, f.Skip(16).Take(6).ToArray())
    End Sub

    <Fact>
    Public Sub RWStr2INIReadsAndWritesThroughKernel32()
        Dim ini As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        ' Reading with a default seeds the file; a write changes only its key.
        Assert.Equal("8788", RWStr2INI("Server", "ServerPort", "8788", False, ini))
        Assert.Equal("x", RWStr2INI("Other", "Key", "x", True, ini))
        Assert.Equal("9000", RWStr2INI("Server", "ServerPort", "9000", True, ini))
        Assert.Equal("9000", RWStr2INI("server", "serverport", "", False, ini))
        Assert.Equal("x", RWStr2INI("Other", "Key", "", False, ini))
        Assert.Equal("", RWStr2INI("Server", "None", "", False, ini))
        ' In a folder named in Chinese the write reaches Config.ini there, not a file cut short.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "服务器" & Guid.NewGuid().ToString("N"))).FullName
        Assert.Equal("9000", RWStr2INI("Server", "ServerPort", "9000", True, Path.Combine(dir, "Config.ini")))
        Assert.Equal("9000", RWStr2INI("Server", "ServerPort", "", False, Path.Combine(dir, "Config.ini")))
        Assert.Equal({"Config.ini"}, Directory.GetFiles(dir).Select(Function(f) Path.GetFileName(f)).ToArray())
    End Sub
End Class
