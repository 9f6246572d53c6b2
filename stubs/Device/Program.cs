// Stand-in for an attendance terminal (a device): one terminal that talks the terminal side of the
// UDP protocol of IxriMex (layouts at the top of Socket1Thread.UdpS1_Event and in FRMcuCMD).
// It answers every command frame addressed to it with an F6 frame, and sends the server its
// heartbeat, its records (resent until acknowledged), card enrol requests and locations.
//   dotnet stubs/Device/bin/Debug/net10.0/Device.dll --mid 5 --sn SN00000005 --server 127.0.0.1:8788
//       [--serial 127.0.0.1:9001] [--pwd 000000] [--cards 123,456] [--beat 5] [--addr 0]
// Then type on its standard input:
//   record CARD [FLAG]   a record of CARD now        swipe CARD   a card enrol request
//   locate TEXT          a location                  quit
using System.Net;
using System.Net.Sockets;
using System.Text;

/// <summary>
/// Runs one simulated terminal on several threads. Each UDP socket (the ephemeral one and, with
/// --serial, a second one bound to that address) has a listener thread that passes every incoming
/// frame through Command and Carry and answers the sender with an F6 frame. A heartbeat thread
/// sends an F1 frame every beat seconds, then any records not yet acknowledged. The main thread
/// turns console lines into records, enrol requests and locations. Changes to mid, the card set,
/// the settings and the pending list happen under the one gate lock, and so does every send.
/// Records take consecutive addresses from nextAddr and stay pending until a 0x4A frame with a
/// four-byte payload names an address at or above theirs. Each F2 frame carries at most 20 records,
/// starting with the first pending address. Without --server no heartbeat runs and every console
/// command other than quit is ignored, but command frames are still answered.
/// </summary>
public static class Device
{
    private static int mid = 1, newMid, beat = 5, nextAddr;
    private static string sn = "SN00000001", pwd = "000000";
    private static IPEndPoint server;
    private static readonly HashSet<long> cards = new HashSet<long>();
    private static readonly Dictionary<string, byte[]> settings = new Dictionary<string, byte[]>();
    private static readonly List<(int Addr, byte[] Rec)> pending = new List<(int, byte[])>();
    private static readonly object gate = new object();
    private static UdpClient net;

    public static void Main(string[] args)
    {
        string serial = null;
        for (int i = 0; i + 1 < args.Length; i += 2)
        {
            string v = args[i + 1];
            switch (args[i])
            {
                case "--mid": mid = int.Parse(v); break;
                case "--sn": sn = v.PadRight(10).Substring(0, 10); break;
                case "--server": server = Parse(v); break;
                case "--serial": serial = v; break;
                case "--pwd": pwd = v; break;
                case "--beat": beat = int.Parse(v); break;
                case "--addr": nextAddr = int.Parse(v); break;
                case "--cards": foreach (string c in v.Split(',', StringSplitOptions.RemoveEmptyEntries)) cards.Add(long.Parse(c)); break;
            }
        }
        net = new UdpClient(new IPEndPoint(IPAddress.Any, 0));
        Listen(net);
        if (serial != null) Listen(new UdpClient(Parse(serial)));
        Say("terminal " + mid + " SN " + sn + " on UDP port " + ((IPEndPoint)net.Client.LocalEndPoint).Port + (serial != null ? ", serial at " + serial : ""));
        if (server != null)
        {
            new Thread(() => { while (true) { Heartbeat(); Thread.Sleep(beat * 1000); } }) { IsBackground = true }.Start();
        }
        string line;
        while ((line = Console.ReadLine()) != null)
        {
            string[] w = line.Trim().Split(' ', 2);
            if (w[0] == "quit") break;
            if (server == null || w.Length < 2) continue;
            if (w[0] == "record")
            {
                string[] a = w[1].Split(' ');
                AddRecord(long.Parse(a[0]), DateTime.Now, a.Length > 1 ? byte.Parse(a[1]) : (byte)0);
                SendRecords();
            }
            else if (w[0] == "swipe")
            {
                long card = long.Parse(w[1]);
                Send(Own(0xF3, 0, new[] { (byte)(card >> 24), (byte)(card >> 16), (byte)(card >> 8), (byte)card }));
            }
            else if (w[0] == "locate")
            {
                Send(Own(0xF4, 0, Encoding.UTF8.GetBytes(w[1])));
            }
        }
    }

    private static IPEndPoint Parse(string hp)
    {
        string[] p = hp.Split(':');
        return new IPEndPoint(IPAddress.Parse(p[0]), int.Parse(p[1]));
    }

    private static void Say(string s) => Console.WriteLine(DateTime.Now.ToString("HH:mm:ss") + " " + s);

    private static int Crc(byte[] b, int from, int to)
    {
        int crc = 0xFFFF;
        for (int n = from; n <= to; n++)
        {
            crc ^= b[n];
            for (int i = 0; i < 8; i++) crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xA001 : crc >> 1;
        }
        return crc;
    }

    private static byte[] WithCrc(List<byte> f, int from)
    {
        f.Add(0);
        f.Add(0);
        byte[] b = f.ToArray();
        int crc = Crc(b, from, b.Length - 3);
        b[b.Length - 2] = (byte)crc;
        b[b.Length - 1] = (byte)(crc >> 8);
        return b;
    }

    /// <summary>A terminal's own frame: kind, b1, MID low, MID high, body, CRC.</summary>
    private static byte[] Own(byte kind, byte b1, byte[] body)
    {
        var f = new List<byte> { kind, b1, (byte)mid, (byte)(mid >> 8) };
        f.AddRange(body);
        return WithCrc(f, 0);
    }

    private static void Send(byte[] f)
    {
        lock (gate) net.Send(f, f.Length, server);
    }

    private static void Heartbeat()
    {
        int last;
        lock (gate) last = nextAddr - 1 - pending.Count;
        var body = new List<byte>(Encoding.ASCII.GetBytes(sn));
        body.AddRange(new[] { (byte)last, (byte)(last >> 8), (byte)(last >> 16) });
        Send(Own(0xF1, 2, body.ToArray()));
        SendRecords();
    }

    private static byte Bcd(int v) => (byte)(v / 10 * 16 + v % 10);

    private static void AddRecord(long card, DateTime t, byte flag)
    {
        byte[] r = { (byte)(card >> 24), (byte)(card >> 16), (byte)(card >> 8), (byte)card, Bcd(t.Year % 100), Bcd(t.Month), Bcd(t.Day), Bcd(t.Hour), Bcd(t.Minute), Bcd(t.Second), flag };
        lock (gate) pending.Add((nextAddr++, r));
        Say("record " + card + " at " + t.ToString("yyyy-MM-dd HH:mm:ss") + " flag " + flag);
    }

    private static void SendRecords()
    {
        byte[] f;
        lock (gate)
        {
            if (pending.Count == 0) return;
            var take = pending.Take(20).ToList();
            var body = new List<byte> { (byte)take[0].Addr, (byte)(take[0].Addr >> 8), (byte)(take[0].Addr >> 16) };
            foreach (var r in take) body.AddRange(r.Rec);
            f = Own(0xF2, (byte)take.Count, body.ToArray());
        }
        Send(f);
    }

    private static void Listen(UdpClient u)
    {
        new Thread(() =>
        {
            while (true)
            {
                var from = new IPEndPoint(IPAddress.Any, 0);
                byte[] f = u.Receive(ref from);
                byte[] answer = Command(f);
                if (answer != null) lock (gate) u.Send(answer, answer.Length, from);
            }
        }) { IsBackground = true }.Start();
    }

    /// <summary>Carries out a command frame and builds its F6 answer (FRMcuCMD.InputReply).</summary>
    private static byte[] Command(byte[] f)
    {
        if (f.Length < 16 || f[6] != 0xFE || f[7] != 0xFE) return null;
        int to = ((f[8] + 0xF0) % 0x80) * 256 + f[9];
        if (to != mid && to != 0) return null;
        byte code = f[13];
        byte[] p = f.Skip(14).Take(f.Length - 16).ToArray();
        byte err = 0;
        byte[] data = new byte[0];
        if (Crc(f, 8, f.Length - 3) != f[f.Length - 2] + f[f.Length - 1] * 256) err = 2;
        else if (Encoding.ASCII.GetString(f, 0, 6) != pwd.PadRight(6, '\0').Substring(0, 6)) err = 1;
        else
        {
            lock (gate) data = Carry(code, p, ref err);
        }
        int len = Math.Max(f[11], (byte)8);
        var r = new byte[len];
        r[0] = 0xF6;
        r[1] = f[9];
        r[2] = err;
        r[3] = f[11];
        r[4] = f[12];
        r[5] = code;
        Array.Copy(data, 0, r, 6, Math.Min(data.Length, len - 8));
        int crc = Crc(r, 0, len - 3);
        r[len - 2] = (byte)crc;
        r[len - 1] = (byte)(crc >> 8);
        return r;
    }

    private static long Card(byte[] p, int at) => (long)p[at] << 24 | (long)p[at + 1] << 16 | (long)p[at + 2] << 8 | p[at + 3];

    private static byte[] Carry(byte code, byte[] p, ref byte err)
    {
        switch (code)
        {
            case 0x4A:
                if (p.Length == 4)
                {
                    // ReplyMcu: records up to this address are stored.
                    int addr = p[0] | p[1] << 8 | p[2] << 16;
                    int before = pending.Count;
                    pending.RemoveAll(r => r.Addr <= addr);
                    if (before != pending.Count) Say("records acknowledged up to address " + addr);
                    return new byte[0];
                }
                Say("self test");
                return Encoding.ASCII.GetBytes("ID:" + mid.ToString("000") + " SN:" + sn);
            case 0x53:
                Say("SN read");
                return Encoding.ASCII.GetBytes(sn);
            case 0x57:
                // A new number takes effect when the terminal restarts.
                newMid = p[4] | p[5] << 8;
                Say("machine number " + newMid + " after restart");
                return new byte[0];
            case 0x45:
                cards.Add(Card(p, 2));
                Say("card " + Card(p, 2) + " enrolled: " + Encoding.UTF8.GetString(p, 8, Math.Max(0, p.Length - 10)).TrimEnd('\0'));
                return new byte[0];
            case 0x43:
                if (!cards.Remove(Card(p, 0))) err = 3;
                Say("card " + Card(p, 0) + (err == 0 ? " deleted" : " not enrolled"));
                return new byte[0];
            case 0x4C:
                Say("shows: " + Encoding.UTF8.GetString(p, 4, Math.Max(0, p.Length - 6)).TrimEnd('\0'));
                return new byte[0];
            case 0x54:
                Say("clock set");
                return new byte[0];
            case 0x52:
                if (newMid > 0) mid = newMid;
                newMid = 0;
                Say("restarted as machine " + mid);
                return new byte[0];
            case 0x49:
                cards.Clear();
                settings.Clear();
                Say("initialised");
                return new byte[0];
            case 0x4D: case 0x42: case 0x56: case 0x41: case 0x60: case 0x61: case 0x62: case 0x63:
                {
                    // A read (first payload byte 0) answers the value kept; a write keeps it.
                    string key = code.ToString("X2");
                    if (p.Length > 0 && p[0] == 1)
                    {
                        settings[key] = p.Skip(1).ToArray();
                        Say("setting " + key + " written");
                        return new byte[0];
                    }
                    return settings.TryGetValue(key, out byte[] v) ? v : new byte[1];
                }
            case 0x50: case 0x48: case 0x4F: case 0x44: case 0x51: case 0x46:
                settings[code.ToString("X2") + (p.Length > 0 ? "-" + p[0] : "")] = p;
                Say("setting " + code.ToString("X2") + " written");
                return new byte[0];
            default:
                err = 4;
                return new byte[0];
        }
    }
}
