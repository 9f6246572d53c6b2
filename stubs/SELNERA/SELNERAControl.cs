// Stand-in for the vendor's terminal control (COM class SELNERA / ActiveX SPKQJ3), which cannot be
// activated here: there is no COM. Compiled into AlveRel.dll as the CoClass of AlveRel.SELNERA.
//
// Each command method builds one frame in the layout of IxriMex's FRMcuCMD.FormatSendData:
//   6-byte ASCII password (ConnectPwd), FE FE, 10 + MID high bits, MID low byte, frame length
//   (FE .. payload), reply length (min 8), sequence id (SendDaId), command code, payload,
//   CRC16/MODBUS over bytes 8..n-3, low byte first.
// Command codes: 4A TestKQJ, 57 IDUp, 45 EnrolCard (FRMcuCMD's), and this stand-in's own:
//   53 MCU_SN, 52 S_RESET, 49 InitMachine, 50 IPUp, 48 HostSetup, 43 EnrolCardDel,
//   4F IoSet, 44 WriteOpenDoor, 51 WriteDiabolo, 46 InfoWrite,
//   4D EnrolModeSel, 42 BackLight, 56 VolumeAdjust, 41 TimeAdjust,
//   60 DoorHolidayGroup, 61 DoorTimeGroup, 62 DoorZoneGroup, 63 DoorGGroup.
// The read/write commands (4D 42 56 41 60-63) start their payload with 0 for a read, 1 for a write.
// SendUserCode("#00-00-1") switches to building only: frames are kept for InceptAnnal(McAnswer),
// nothing is sent. Otherwise the frame goes by UDP to where the last of RemoteHost and CommPort set
// points: RemoteHost:RemotePort, or serial port COMn (also without a RemoteHost), which here is
// the UDP address "host:port" in the environment variable SELNERA_COMn. RemoteHost takes a text
// such as frmKQ's IP box holds ("host:port,password,..."): the host before ':' or ',', the port
// after ':' as RemotePort. The answer is an F6 frame (FRMcuCMD.InputReply) with the same code, MID
// and sequence id, awaited InputDelay ms (1000 when 0).
namespace AlveRel
{
    using System;
    using System.Collections.Generic;
    using System.Net;
    using System.Net.Sockets;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Text;

    [ClassInterface(ClassInterfaceType.None)]
    public class SELNERAControl : SELNERA, IConnectionPointContainer, IConnectionPoint
    {
        public const int ErrPortNotAvailable = -1, ErrNoAnswer = -2, ErrArgument = -3;

        private readonly Dictionary<int, __SELNERA> sinks = new Dictionary<int, __SELNERA>();
        private int nextCookie = 1;
        private __SELNERA_EventProvider provider;
        private readonly HashSet<string> userCodes = new HashSet<string>();
        private byte[] lastFrame = new byte[0];
        private byte nextSeq = 0xD0;
        private int? seqOnce;
        private int sendDaId;
        private string remoteHost = "";
        private short commPort = 1;
        private bool toSerial = true;

        public int InputDelay { get; set; }
        public bool CancelWork { get; set; }
        public string ServerHost { get; set; } = "";
        public int ServerPort { get; set; }
        public int ErrNumber { get; set; }
        /// <summary>The last frame's sequence id; a value set is the next frame's.</summary>
        public int SendDaId
        {
            get { return this.sendDaId; }
            set { this.sendDaId = value; this.seqOnce = value; }
        }
        public bool Help { get; set; }
        public short CardLength { get; set; } = 10;
        public bool PassOK => true;
        public LanguageType Language { get; set; }
        public ConnectType ConnectMode { get; set; }
        public string ConnectPwd { get; set; } = "000000";
        public string RemoteHost
        {
            get { return this.remoteHost; }
            set
            {
                string[] hp = (value ?? "").Split(',')[0].Split(':');
                int port;
                if (hp.Length > 1 && int.TryParse(hp[1], out port))
                {
                    this.RemotePort = port;
                }
                this.remoteHost = hp[0];
                this.toSerial = false;
            }
        }
        public int RemotePort { get; set; } = 8788;
        public bool PortOpen { get; set; }
        public short CommPort
        {
            get { return this.commPort; }
            set { this.commPort = value; this.toSerial = true; }
        }
        public string CommSettings { get; set; } = "115200,n,8,1";
        public bool OnlineKQ { get; set; }

        private bool BuildOnly => this.userCodes.Contains("#00-00-1");

        public bool SendUserCode(string CodeStr)
        {
            if (CodeStr == null || !CodeStr.StartsWith("#") || CodeStr.Length < 3)
            {
                this.ErrNumber = ErrArgument;
                return false;
            }
            // "#aa-bb-1" turns option aa-bb on, "#aa-bb-0" off.
            string key = CodeStr.Substring(0, CodeStr.Length - 1);
            this.userCodes.Remove(key + "0");
            this.userCodes.Remove(key + "1");
            this.userCodes.Add(CodeStr);
            return true;
        }

        public string get_GetErrMessage(int Err_Number)
        {
            switch (Err_Number)
            {
                case 0: return "操作成功";
                case ErrPortNotAvailable: return "通讯端口不可用 (COM" + this.CommPort + ")";
                case ErrNoAnswer: return "机器无应答";
                case ErrArgument: return "参数错误";
                default: return "机器返回错误 " + Err_Number;
            }
        }

        public object InceptAnnal(InceptType IncMode = InceptType.Inc_Note, int Amount = 1)
        {
            if (IncMode != InceptType.McAnswer)
            {
                throw new NotSupportedException("InceptAnnal(" + IncMode + ")");
            }
            return (byte[])this.lastFrame.Clone();
        }

        public string TestKQJ(short MCID)
        {
            return this.Text(this.Exchange(MCID, 0x4A, 40, 0, 0));
        }

        public string MCU_SN(short MCID, string AdminCode)
        {
            return this.Text(this.Exchange(MCID, 0x53, 24, Encoding.ASCII.GetBytes(AdminCode ?? "")));
        }

        public bool S_RESET(short MCID)
        {
            return this.Exchange(MCID, 0x52, 8) != null;
        }

        public bool InitMachine(short MCID, MCUInitType InitVal = MCUInitType.mInitValA)
        {
            return this.Exchange(MCID, 0x49, 8, (byte)InitVal) != null;
        }

        public bool IPUp(short MCID, string nIp, short nPort, string nPwd)
        {
            IPAddress ip;
            if (!IPAddress.TryParse(nIp ?? "", out ip))
            {
                this.ErrNumber = ErrArgument;
                return false;
            }
            return this.Exchange(MCID, 0x50, 8, Concat(ip.GetAddressBytes(), Port(nPort), Encoding.ASCII.GetBytes((nPwd ?? "").PadRight(6, '\0').Substring(0, 6)))) != null;
        }

        public bool HostSetup(short MCID, string sIp, short sPort = 8788, string HostName = "")
        {
            IPAddress ip;
            if (!IPAddress.TryParse(sIp ?? "", out ip))
            {
                this.ErrNumber = ErrArgument;
                return false;
            }
            return this.Exchange(MCID, 0x48, 8, Concat(ip.GetAddressBytes(), Port(sPort), Encoding.ASCII.GetBytes(HostName ?? ""))) != null;
        }

        public bool IDUp(short MCID, object NewID)
        {
            int id = Convert.ToInt32(NewID);
            return this.Exchange(MCID, 0x57, 8, 0, 0, 0, 0x80, (byte)(id % 256), (byte)(id / 256)) != null;
        }

        public bool EnrolCard(short MCID, string CardID, string tName = "", short DoorGroupA = 0, short DoorGroupB = 0, short InfoGroup = 0)
        {
            long card;
            if (!long.TryParse(CardID, out card))
            {
                this.ErrNumber = ErrArgument;
                return false;
            }
            byte[] head = { 0x80, 0, (byte)(card >> 24), (byte)(card >> 16), (byte)(card >> 8), (byte)card, (byte)(((DoorGroupA & 15) << 4) | (DoorGroupB & 15)), (byte)InfoGroup };
            return this.Exchange(MCID, 0x45, 8, Concat(head, Encoding.Default.GetBytes(tName ?? ""), new byte[2])) != null;
        }

        public bool EnrolCardDel(short MCID, string CardID)
        {
            long card;
            if (!long.TryParse(CardID, out card))
            {
                this.ErrNumber = ErrArgument;
                return false;
            }
            return this.Exchange(MCID, 0x43, 8, (byte)(card >> 24), (byte)(card >> 16), (byte)(card >> 8), (byte)card) != null;
        }

        public bool IoSet(short MCID, short IOType, short Parameter)
        {
            return this.Exchange(MCID, 0x4F, 8, (byte)IOType, (byte)Parameter) != null;
        }

        public bool WriteOpenDoor(short MCID, short OpenTime)
        {
            return this.Exchange(MCID, 0x44, 8, (byte)OpenTime) != null;
        }

        public bool WriteDiabolo(short MCID, short DNumber, string DDTime, short DLTime, string DWeek, bool DOp = true, short MusicID = 0)
        {
            byte[] head = { (byte)DNumber, (byte)DLTime, (byte)(DOp ? 1 : 0), (byte)MusicID };
            return this.Exchange(MCID, 0x51, 8, Concat(head, Encoding.Default.GetBytes(DDTime + "|" + DWeek))) != null;
        }

        public bool InfoWrite(short MCID, short DNumber, float StartHour, float EndHour, short State, string DWeek, string StrInfo)
        {
            int a = (int)Math.Round(StartHour * 60), b = (int)Math.Round(EndHour * 60);
            byte[] head = { (byte)DNumber, (byte)State, (byte)(a >> 8), (byte)a, (byte)(b >> 8), (byte)b };
            return this.Exchange(MCID, 0x46, 8, Concat(head, Encoding.Default.GetBytes(DWeek + "|" + StrInfo))) != null;
        }

        public bool EnrolModeSel(short MCID, ref short NewVal, bool bRead = true)
        {
            return this.ReadWrite(MCID, 0x4D, ref NewVal, bRead);
        }

        public bool TimeAdjust(short MCID, ref short NewVal, bool bRead = true)
        {
            return this.ReadWrite(MCID, 0x41, ref NewVal, bRead);
        }

        public bool VolumeAdjust(short MCID, ref short NewVal, bool bRead = true)
        {
            return this.ReadWrite(MCID, 0x56, ref NewVal, bRead);
        }

        public bool BackLight(short MCID, ref bool NewVal, bool bRead = true)
        {
            short v = (short)(NewVal ? 1 : 0);
            bool ok = this.ReadWrite(MCID, 0x42, ref v, bRead);
            NewVal = v != 0;
            return ok;
        }

        public string DoorHolidayGroup(short MCID, string UserData, bool bRead = true)
        {
            return this.Group(MCID, 0x60, UserData, bRead);
        }

        public string DoorTimeGroup(short MCID, string UserData, bool bRead = true)
        {
            return this.Group(MCID, 0x61, UserData, bRead);
        }

        public string DoorZoneGroup(short MCID, string UserData, bool bRead = true)
        {
            return this.Group(MCID, 0x62, UserData, bRead);
        }

        public string DoorGGroup(short MCID, string UserData, bool bRead = true)
        {
            return this.Group(MCID, 0x63, UserData, bRead);
        }

        private bool ReadWrite(short MCID, byte code, ref short val, bool bRead)
        {
            byte[] data = this.Exchange(MCID, code, 10, (byte)(bRead ? 0 : 1), (byte)val);
            if (data == null)
            {
                return false;
            }
            if (bRead && data.Length > 0 && !this.BuildOnly)
            {
                val = data[0];
            }
            return true;
        }

        private string Group(short MCID, byte code, string userData, bool bRead)
        {
            byte[] data = this.Exchange(MCID, code, 72, Concat(new[] { (byte)(bRead ? 0 : 1) }, Encoding.ASCII.GetBytes(userData ?? "")));
            if (data == null)
            {
                return "";
            }
            return bRead && !this.BuildOnly ? this.Text(data) : userData;
        }

        private string Text(byte[] data)
        {
            return data == null ? "" : Encoding.Default.GetString(data).TrimEnd('\0');
        }

        private static byte[] Port(int port)
        {
            return new[] { (byte)(port >> 8), (byte)port };
        }

        private static byte[] Concat(params byte[][] parts)
        {
            var all = new List<byte>();
            foreach (byte[] p in parts)
            {
                all.AddRange(p);
            }
            return all.ToArray();
        }

        public static int CRC16(byte[] buf, int from, int to)
        {
            int crc = 0xFFFF;
            for (int n = from; n <= to; n++)
            {
                crc ^= buf[n];
                for (int i = 0; i < 8; i++)
                {
                    crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xA001 : crc >> 1;
                }
            }
            return crc;
        }

        /// <summary>Builds a frame in FormatSendData's layout.</summary>
        private byte[] Build(short mcid, byte code, int replyLen, byte[] payload)
        {
            byte[] f = new byte[6 + 8 + payload.Length + 2];
            Encoding.ASCII.GetBytes((this.ConnectPwd ?? "").PadRight(6, '\0').Substring(0, 6)).CopyTo(f, 0);
            f[6] = f[7] = 0xFE;
            f[8] = (byte)(0x10 + ((mcid >> 8) & 0x7F));
            f[9] = (byte)mcid;
            f[10] = (byte)(f.Length - 8);
            f[11] = (byte)Math.Max(replyLen, 8);
            if (this.seqOnce.HasValue)
            {
                f[12] = (byte)this.seqOnce.Value;
                this.seqOnce = null;
            }
            else
            {
                f[12] = this.nextSeq;
                this.nextSeq = (byte)(this.nextSeq >= 0xEF ? 0xD0 : this.nextSeq + 1);
            }
            f[13] = code;
            payload.CopyTo(f, 14);
            int crc = CRC16(f, 8, f.Length - 3);
            f[f.Length - 2] = (byte)crc;
            f[f.Length - 1] = (byte)(crc >> 8);
            this.sendDaId = f[12];
            return f;
        }

        /// <summary>
        /// Builds the frame and, unless building only, sends it and waits for its answer. Returns
        /// the answer's data, or null with ErrNumber set.
        /// </summary>
        private byte[] Exchange(short mcid, byte code, int replyLen, params byte[] payload)
        {
            byte[] f = this.Build(mcid, code, replyLen, payload);
            this.lastFrame = f;
            this.ErrNumber = 0;
            if (this.BuildOnly)
            {
                return new byte[0];
            }
            IPEndPoint to = this.Target();
            if (to == null)
            {
                this.ErrNumber = ErrPortNotAvailable;
                return null;
            }
            byte[] data = null;
            int err = ErrNoAnswer;
            using (var udp = new UdpClient(new IPEndPoint(IPAddress.Any, 0)))
            {
                udp.Send(f, f.Length, to);
                DateTime until = DateTime.Now.AddMilliseconds(this.InputDelay > 0 ? this.InputDelay : 1000);
                while (err == ErrNoAnswer && DateTime.Now < until)
                {
                    udp.Client.ReceiveTimeout = Math.Max(1, (int)(until - DateTime.Now).TotalMilliseconds);
                    byte[] r;
                    try
                    {
                        var from = new IPEndPoint(IPAddress.Any, 0);
                        r = udp.Receive(ref from);
                    }
                    catch (SocketException)
                    {
                        break;
                    }
                    if (r.Length >= 8 && r[0] == 0xF6 && r[1] == f[9] && r[4] == f[12] && r[5] == code
                        && CRC16(r, 0, r.Length - 3) == r[r.Length - 2] + r[r.Length - 1] * 256)
                    {
                        err = r[2];
                        data = new byte[r.Length - 8];
                        Array.Copy(r, 6, data, 0, data.Length);
                    }
                }
            }
            this.ErrNumber = err;
            this.RaiseSendACK(f[12], err);
            return err == 0 ? data : null;
        }

        private IPEndPoint Target()
        {
            string addr = this.RemoteHost;
            int port = this.RemotePort;
            if (this.toSerial || string.IsNullOrEmpty(addr))
            {
                // A serial port here is a UDP address named by the environment.
                string[] hp = (Environment.GetEnvironmentVariable("SELNERA_COM" + this.CommPort) ?? "").Split(':');
                if (hp.Length != 2 || !int.TryParse(hp[1], out port))
                {
                    return null;
                }
                addr = hp[0];
            }
            try
            {
                IPAddress ip;
                if (!IPAddress.TryParse(addr, out ip))
                {
                    ip = Dns.GetHostAddresses(addr)[0];
                }
                return new IPEndPoint(ip, port);
            }
            catch (Exception)
            {
                return null;
            }
        }

        private void RaiseSendACK(int sendId, int errId)
        {
            __SELNERA[] list;
            lock (this.sinks)
            {
                list = new List<__SELNERA>(this.sinks.Values).ToArray();
            }
            foreach (__SELNERA sink in list)
            {
                sink.SendACKEvent(sendId, errId);
            }
        }

        // Events: handlers are advised on this control's connection point through the interop
        // event provider, as with the real control; AxHost's sink advises directly.
        private __SELNERA_EventProvider Provider
        {
            get
            {
                lock (this.sinks)
                {
                    return this.provider ?? (this.provider = new __SELNERA_EventProvider(this));
                }
            }
        }

        public event __SELNERA_InputEventReEventHandler InputEventRe
        {
            add { this.Provider.add_InputEventRe(value); }
            remove { this.Provider.remove_InputEventRe(value); }
        }

        public event __SELNERA_ProgressEventEventHandler ProgressEvent
        {
            add { this.Provider.add_ProgressEvent(value); }
            remove { this.Provider.remove_ProgressEvent(value); }
        }

        public event __SELNERA_SendACKEventEventHandler SendACKEvent
        {
            add { this.Provider.add_SendACKEvent(value); }
            remove { this.Provider.remove_SendACKEvent(value); }
        }

        /// <summary>
        /// The COM contract has this hand back an enumerator of the container's connection points;
        /// this stub throws NotSupportedException instead, so only FindConnectionPoint reaches its
        /// single point.
        /// </summary>
        void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotSupportedException("EnumConnectionPoints");
        }

        void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            // An unknown interface id throws ArgumentException here, where the COM contract
            // answers CONNECT_E_NOCONNECTION; the only id accepted is that of __SELNERA, and the
            // point found is this object itself.
            if (riid != typeof(__SELNERA).GUID)
            {
                throw new ArgumentException("no connection point for " + riid);
            }
            ppCP = this;
        }

        void IConnectionPoint.GetConnectionInterface(out Guid pIID)
        {
            pIID = typeof(__SELNERA).GUID;
        }

        void IConnectionPoint.GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
        {
            ppCPC = this;
        }

        void IConnectionPoint.Advise(object pUnkSink, out int pdwCookie)
        {
            lock (this.sinks)
            {
                pdwCookie = this.nextCookie++;
                // The cast throws InvalidCastException for a sink that is not a __SELNERA, where
                // the COM contract answers CONNECT_E_CANNOTCONNECT; the cookie number is used up
                // even then.
                this.sinks.Add(pdwCookie, (__SELNERA)pUnkSink);
            }
        }

        void IConnectionPoint.Unadvise(int dwCookie)
        {
            lock (this.sinks)
            {
                // An unknown cookie is ignored here, since Dictionary.Remove just returns false,
                // whereas the COM contract answers CONNECT_E_NOCONNECTION.
                this.sinks.Remove(dwCookie);
            }
        }

        void IConnectionPoint.EnumConnections(out IEnumConnections ppEnum)
        {
            throw new NotSupportedException("EnumConnections");
        }

        // Members that no program calls.
        public string ValToHex(double v, short reLen, bool bRev = true) { throw new NotSupportedException("ValToHex"); }
        public bool MockKQ(short MCID) { throw new NotSupportedException("MockKQ"); }
        public bool IOReSet(short MCID, short IOType, ref short Parameter) { throw new NotSupportedException("IOReSet"); }
        public bool ContrastSet(short MCID, ref short NewVal, bool bRead = true) { throw new NotSupportedException("ContrastSet"); }
        public bool OutMode_TTS(short MCID, ref short NewVal, bool bRead = true) { throw new NotSupportedException("OutMode_TTS"); }
        public bool TextSend(short MCID, string sTxt, short Row, bool Sound) { throw new NotSupportedException("TextSend"); }
        public bool MusicTest(short MCID, ref short MusicID) { throw new NotSupportedException("MusicTest"); }
        public bool OpenDoor(short MCID, short OpenTime) { throw new NotSupportedException("OpenDoor"); }
        public short ReadOpenDoor(short MCID) { throw new NotSupportedException("ReadOpenDoor"); }
        public string ReadDiabolo(short MCID, short DNumber) { throw new NotSupportedException("ReadDiabolo"); }
        public bool TimeUp(short MCID, object KQJTime) { throw new NotSupportedException("TimeUp"); }
        public bool BaudUp(short MCID, int KQJBaud) { throw new NotSupportedException("BaudUp"); }
        public string getClientAddr(short MCID, string Server_Host, int Server_Port) { throw new NotSupportedException("getClientAddr"); }
        public bool WritePwd(short MCID, string PwdV) { throw new NotSupportedException("WritePwd"); }
        public int EnrolCardCount(short MCID) { throw new NotSupportedException("EnrolCardCount"); }
        public bool EnrolCardRead(short MCID, string CardID, ref string tName) { throw new NotSupportedException("EnrolCardRead"); }
        public bool InceptCmd(short MCID, int iCount, ref string LastNote, bool bSynchro = true) { throw new NotSupportedException("InceptCmd"); }
        public bool OpenLineKQ(short MCID, short cval = 6) { throw new NotSupportedException("OpenLineKQ"); }
        public bool ClearData(short MCID) { throw new NotSupportedException("ClearData"); }
        public string InfoRead(short MCID, short DNumber) { throw new NotSupportedException("InfoRead"); }
        public bool CardPwdAuthentication(short MCID, byte SectorAdr, string hexPwd, ref string reCardId, bool AUTH_LB) { throw new NotSupportedException("CardPwdAuthentication"); }
        public string CardDataRead(short MCID, byte BlockAdr) { throw new NotSupportedException("CardDataRead"); }
        public bool CardDataWrite(short MCID, byte BlockAdr, ref string hexData) { throw new NotSupportedException("CardDataWrite"); }
        public bool CardPwdSet(short MCID, ref string hexPwd) { throw new NotSupportedException("CardPwdSet"); }
        public bool CardSetting(short MCID, byte SectorAdr, ref string hexData) { throw new NotSupportedException("CardSetting"); }
        public string getMemoryData(short MCID, int nAddr, short nCount, short DisMode) { throw new NotSupportedException("getMemoryData"); }
        public void InputByte(ref Array bytes) { throw new NotSupportedException("InputByte"); }
    }
}
