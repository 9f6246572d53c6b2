/*
 * Tests run the AxSPKQJ3 wrapper against the SELNERA control, with a loopback UDP socket playing
 * the terminal that either answers one frame or stays silent. Each test builds the wrapper through
 * Created, points RemoteHost and RemotePort at that socket and calls one command. It then checks
 * the returned value, ErrNumber and the SendACK events that reach the host's handlers. One test
 * uses SELNERA directly to add and remove handlers, and the build-only test reads its frame back
 * through InceptAnnal instead of sending it.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using AlveRel;
using AxAlveRel;
using Xunit;

public class AxSPKQJ3Tests
{
    /// <summary>
    /// EndInit creates the control that every member needs; the last test shows members throwing
    /// without it.
    /// </summary>
    private static AxSPKQJ3 Created()
    {
        var ax = new AxSPKQJ3();
        ax.BeginInit();
        ax.EndInit();
        return ax;
    }

    private static int Crc(byte[] b, int from, int to) => SELNERAControl.CRC16(b, from, to);

    [Fact]
    public void CallReachesTheTerminalAndItsAnswerComesBackWithSendACK()
    {
        using (var terminal = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
        {
            var answering = new Thread(() =>
            {
                var from = new IPEndPoint(IPAddress.Any, 0);
                byte[] cmd = terminal.Receive(ref from);
                byte[] text = Encoding.ASCII.GetBytes("ID:005");
                // The answer is as long as the command's reply length byte (40 for TestKQJ), so
                // the control takes 40 - 8 = 32 data bytes: "ID:005" and zeros, which its text
                // conversion trims.
                var r = new byte[cmd[11]];
                r[0] = 0xF6;
                // Copies command bytes 9 to 13 (MID low, frame length, reply length, sequence id,
                // code) into answer bytes 1 to 5; the next line puts error 0 in place of the frame
                // length, leaving the MID, sequence id and code that the control matches.
                Array.Copy(cmd, 9, r, 1, 5);
                r[2] = 0;
                Array.Copy(text, 0, r, 6, text.Length);
                int crc = Crc(r, 0, r.Length - 3);
                r[r.Length - 2] = (byte)crc;
                r[r.Length - 1] = (byte)(crc >> 8);
                terminal.Send(r, r.Length, from);
            });
            answering.Start();
            var ax = Created();
            var acks = new System.Collections.Generic.List<int[]>();
            ax.SendACKEvent += (s, e) => acks.Add(new[] { e.send_Id, e.errId });
            ax.RemoteHost = "127.0.0.1";
            ax.RemotePort = ((IPEndPoint)terminal.Client.LocalEndPoint).Port;
            ax.InputDelay = 3000;

            Assert.Equal("ID:005", ax.TestKQJ(5));
            Assert.Equal(0, ax.ErrNumber);
            Assert.Equal(new[] { ax.SendDaId, 0 }, Assert.Single(acks));
            answering.Join();
        }
    }

    [Fact]
    public void UnansweredExchangeRelaysMinusTwoThroughTheMulticaster()
    {
        using (var silent = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
        {
            var ax = Created();
            int[] ack = null;
            ax.SendACKEvent += (s, e) => ack = new[] { e.send_Id, e.errId };
            ax.RemoteHost = "127.0.0.1";
            ax.RemotePort = ((IPEndPoint)silent.Client.LocalEndPoint).Port;
            ax.InputDelay = 200;

            // Nothing answers, so after 200 ms the exchange ends with -2, the no-answer error, and
            // still raises one SendACK with that value.
            Assert.False(ax.S_RESET(7));
            Assert.Equal(-2, ax.ErrNumber);
            Assert.Equal(new[] { ax.SendDaId, -2 }, ack);
            Assert.Equal("机器无应答", ax.get_GetErrMessage(ax.ErrNumber));
        }
    }

    [Fact]
    public void TheControlsLastEventHandlerCanBeRemovedAndOneAddedAgain()
    {
        using (var silent = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
        {
            var kqj = new SELNERA();
            kqj.RemoteHost = "127.0.0.1";
            kqj.RemotePort = ((IPEndPoint)silent.Client.LocalEndPoint).Port;
            kqj.InputDelay = 200;
            var acks = new System.Collections.Generic.List<int>();
            __SELNERA_SendACKEventEventHandler removed = (id, err) => acks.Add(1);
            kqj.SendACKEvent += removed;
            kqj.SendACKEvent -= removed;
            kqj.SendACKEvent += (id, err) => acks.Add(err);

            Assert.False(kqj.S_RESET(7));
            Assert.Equal(new[] { -2 }, acks);
        }
    }

    [Fact]
    public void ShortOverloadThroughReflectionBuildsTheFrame()
    {
        var ax = Created();
        ax.ConnectPwd = "123456";
        Assert.True(ax.SendUserCode("#00-00-1"));

        // In build-only mode nothing is sent and the answer data is empty, so the text is "". For
        // MID 0x0123, byte 8 is 0x10 + 0x01 = 0x11 and byte 9 is 0x23.
        Assert.Equal("", ax.MCU_SN(0x0123));
        var f = (byte[])ax.InceptAnnal(InceptType.McAnswer, 0);
        Assert.Equal("123456", Encoding.ASCII.GetString(f, 0, 6));
        Assert.Equal(new byte[] { 0xFE, 0xFE, 0x11, 0x23, (byte)(f.Length - 8) }, new[] { f[6], f[7], f[8], f[9], f[10] });
        Assert.Equal((byte)ax.SendDaId, f[12]);
        Assert.Equal(0x53, f[13]);
        Assert.Equal(Crc(f, 8, f.Length - 3), f[f.Length - 2] + f[f.Length - 1] * 256);
    }

    [Fact]
    public void SerialPortWithoutItsSettingIsNotAvailable()
    {
        var ax = Created();
        // Selects serial port 31, whose address comes from the SELNERA_COM31 environment variable;
        // the test expects it unset, which leaves no target.
        ax.CommPort = 31;
        Assert.Equal("", ax.TestKQJ(1));
        Assert.Equal(SELNERAControl.ErrPortNotAvailable, ax.ErrNumber);
    }

    [Fact]
    public void BeforeEndInitEveryMemberThrows()
    {
        var ax = new AxSPKQJ3();
        Assert.Throws<AxHost.InvalidActiveXStateException>(() => ax.RemoteHost);
        Assert.Throws<AxHost.InvalidActiveXStateException>(() => ax.TestKQJ(1));
        Assert.Throws<AxHost.InvalidActiveXStateException>(() => ax.MCU_SN(1));
    }
}
