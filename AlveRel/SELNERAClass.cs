#pragma warning disable 1591

namespace AlveRel
{
    using System;
    using System.Runtime.InteropServices;

    [Guid("69C89622-72A9-40E1-A964-2D0D4A1D18B4")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("AlveRel.__SELNERA\0\0")]
    [ComImport()]
    public partial class SELNERAClass : _SELNERA, SELNERA, __SELNERA_Event
    {
        
        /// <summary>
        /// Each DispId must match the dispatch id the COM object assigns, because the call is
        /// routed by this number and not by the method name. ValToHex takes no MCID, and bRev is
        /// true when the caller leaves it out.
        /// </summary>
        [DispId(1610809441)]
        public virtual extern string ValToHex(double v, short reLen, bool bRev = true);
        
        [DispId(1610809447)]
        public virtual extern bool MockKQ(short MCID);
        
        [DispId(1610809448)]
        public virtual extern string TestKQJ(short MCID);
        
        /// <summary>
        /// AdminCode is optional and has no default value, so leaving it out sends the marshaller's
        /// missing value rather than a chosen string.
        /// </summary>
        [DispId(1610809449)]
        public virtual extern string MCU_SN(short MCID, [Optional, MarshalAs(UnmanagedType.BStr)] string AdminCode);
        
        /// <summary>
        /// Parameter is passed by ref, so the COM object can replace the caller's value. IoSet
        /// below takes the same value by value.
        /// </summary>
        [DispId(1610809450)]
        public virtual extern bool IOReSet(short MCID, short IOType, ref short Parameter);
        
        [DispId(1610809451)]
        public virtual extern bool IoSet(short MCID, short IOType, short Parameter);
        
        /// <summary>
        /// NewVal is marked In, Out and Optional, so the COM side may overwrite the caller's
        /// variable and the caller may omit it. bRead is true unless the caller passes false. The
        /// next five methods follow the same shape.
        /// </summary>
        [DispId(1610809454)]
        public virtual extern bool TimeAdjust(short MCID, [In, Out, Optional] ref short NewVal, bool bRead = true);
        
        [DispId(1610809455)]
        public virtual extern bool EnrolModeSel(short MCID, [In, Out, Optional] ref short NewVal, bool bRead = true);
        
        [DispId(1610809456)]
        public virtual extern bool ContrastSet(short MCID, [In, Out, Optional] ref short NewVal, bool bRead = true);
        
        /// <summary>
        /// This method uses the same read-or-write shape, but with a bool in place of a short.
        /// </summary>
        [DispId(1610809457)]
        public virtual extern bool BackLight(short MCID, [In, Out, Optional] ref bool NewVal, bool bRead = true);
        
        [DispId(1610809458)]
        public virtual extern bool VolumeAdjust(short MCID, [In, Out, Optional] ref short NewVal, bool bRead = true);
        
        [DispId(1610809459)]
        public virtual extern bool OutMode_TTS(short MCID, [In, Out, Optional] ref short NewVal, bool bRead = true);
        
        /// <summary>
        /// Sound is optional with no default, so omitting it passes false.
        /// </summary>
        [DispId(1610809460)]
        public virtual extern bool TextSend(short MCID, [MarshalAs(UnmanagedType.BStr)] string sTxt, short Row, [Optional] bool Sound);
        
        [DispId(1610809461)]
        public virtual extern bool MusicTest(short MCID, ref short MusicID);
        
        [DispId(1610809462)]
        public virtual extern string DoorTimeGroup(short MCID, [MarshalAs(UnmanagedType.BStr)] string UserData, bool bRead = true);
        
        [DispId(1610809463)]
        public virtual extern string DoorZoneGroup(short MCID, [MarshalAs(UnmanagedType.BStr)] string UserData, bool bRead = true);
        
        [DispId(1610809464)]
        public virtual extern string DoorHolidayGroup(short MCID, [MarshalAs(UnmanagedType.BStr)] string UserData, bool bRead = true);
        
        [DispId(1610809465)]
        public virtual extern string DoorGGroup(short MCID, [MarshalAs(UnmanagedType.BStr)] string UserData, bool bRead = true);
        
        [DispId(1610809466)]
        public virtual extern bool OpenDoor(short MCID, short OpenTime);
        
        [DispId(1610809467)]
        public virtual extern bool WriteOpenDoor(short MCID, short OpenTime);
        
        [DispId(1610809468)]
        public virtual extern short ReadOpenDoor(short MCID);
        
        /// <summary>
        /// When omitted, DOp is true and MusicID is 0. The two schedule values are passed as BSTR
        /// strings.
        /// </summary>
        [DispId(1610809469)]
        public virtual extern bool WriteDiabolo(short MCID, short DNumber, [MarshalAs(UnmanagedType.BStr)] string DDTime, short DLTime, [MarshalAs(UnmanagedType.BStr)] string DWeek, bool DOp = true, short MusicID = 0);
        
        [DispId(1610809470)]
        public virtual extern string ReadDiabolo(short MCID, short DNumber);
        
        /// <summary>
        /// KQJTime is marshalled as a VARIANT, so the boxed .NET value's type decides the VARIANT
        /// type the COM side receives.
        /// </summary>
        [DispId(1610809471)]
        public virtual extern bool TimeUp(short MCID, [MarshalAs(UnmanagedType.Struct)] object KQJTime);
        
        [DispId(1610809472)]
        public virtual extern bool IPUp(short MCID, [MarshalAs(UnmanagedType.BStr)] string nIp, short nPort, [MarshalAs(UnmanagedType.BStr)] string nPwd);
        
        [DispId(1610809473)]
        public virtual extern bool IDUp(short MCID, [MarshalAs(UnmanagedType.Struct)] object NewID);
        
        [DispId(1610809474)]
        public virtual extern bool BaudUp(short MCID, int KQJBaud);
        
        [DispId(1610809476)]
        public virtual extern string getClientAddr(short MCID, [MarshalAs(UnmanagedType.BStr)] string Server_Host, int Server_Port);
        
        /// <summary>
        /// DefaultParameterValue makes sPort 8788 when omitted, and I2 keeps it a 16-bit integer.
        /// HostName may be left out.
        /// </summary>
        [DispId(1610809477)]
        public virtual extern bool HostSetup(short MCID, [MarshalAs(UnmanagedType.BStr)] string sIp, [Optional, DefaultParameterValue((short)8788), MarshalAs(UnmanagedType.I2)] short sPort, [Optional, MarshalAs(UnmanagedType.BStr)] string HostName);
        
        [DispId(1610809478)]
        public virtual extern bool WritePwd(short MCID, [MarshalAs(UnmanagedType.BStr)] string PwdV);
        
        [DispId(1610809479)]
        public virtual extern int EnrolCardCount(short MCID);
        
        /// <summary>
        /// If the three group numbers are not given, each one is 0.
        /// </summary>
        [DispId(1610809480)]
        public virtual extern bool EnrolCard(short MCID, [MarshalAs(UnmanagedType.BStr)] string CardID, [Optional, MarshalAs(UnmanagedType.BStr)] string tName, short DoorGroupA = 0, short DoorGroupB = 0, short InfoGroup = 0);
        
        [DispId(1610809481)]
        public virtual extern bool EnrolCardDel(short MCID, [MarshalAs(UnmanagedType.BStr)] string CardID);
        
        [DispId(1610809482)]
        public virtual extern bool EnrolCardRead(short MCID, [MarshalAs(UnmanagedType.BStr)] string CardID, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string tName);
        
        /// <summary>
        /// If iCount is omitted it is 0. LastNote is an in/out BSTR, so the string the caller
        /// passes may come back replaced.
        /// </summary>
        [DispId(1610809487)]
        public virtual extern bool InceptCmd(short MCID, [Optional] int iCount, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string LastNote, bool bSynchro = true);
        
        /// <summary>
        /// The result comes back from a VARIANT, so its runtime type is set by the COM side and
        /// must be checked before casting. By default IncMode is Inc_Note (0) and Amount is 1.
        /// </summary>
        [DispId(1610809488)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object InceptAnnal(InceptType IncMode = InceptType.Inc_Note, int Amount = 1);
        
        /// <summary>
        /// If cval is not given, 6 is sent.
        /// </summary>
        [DispId(1610809489)]
        public virtual extern bool OpenLineKQ(short MCID, short cval = 6);
        
        [DispId(1610809490)]
        public virtual extern bool ClearData(short MCID);
        
        /// <summary>
        /// StartHour and EndHour are floats, so fractional hours can be passed.
        /// </summary>
        [DispId(1610809491)]
        public virtual extern bool InfoWrite(short MCID, short DNumber, float StartHour, float EndHour, short State, [MarshalAs(UnmanagedType.BStr)] string DWeek, [MarshalAs(UnmanagedType.BStr)] string StrInfo);
        
        [DispId(1610809492)]
        public virtual extern string InfoRead(short MCID, short DNumber);
        
        /// <summary>
        /// SectorAdr and BlockAdr in this group are single bytes, so only addresses 0 to 255 fit.
        /// reCardId is in/out and may be omitted.
        /// </summary>
        [DispId(1610809494)]
        public virtual extern bool CardPwdAuthentication(short MCID, byte SectorAdr, [MarshalAs(UnmanagedType.BStr)] string hexPwd, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string reCardId, [Optional] bool AUTH_LB);
        
        [DispId(1610809495)]
        public virtual extern string CardDataRead(short MCID, byte BlockAdr);
        
        /// <summary>
        /// hexData is passed by ref as in/out, so after the call the caller's string may be a
        /// different one. CardPwdSet and CardSetting work the same way.
        /// </summary>
        [DispId(1610809496)]
        public virtual extern bool CardDataWrite(short MCID, byte BlockAdr, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string hexData);
        
        [DispId(1610809497)]
        public virtual extern bool CardPwdSet(short MCID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string hexPwd);
        
        [DispId(1610809498)]
        public virtual extern bool CardSetting(short MCID, byte SectorAdr, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string hexData);
        
        /// <summary>
        /// If InitVal is omitted, mInitValA (3) is sent.
        /// </summary>
        [DispId(1610809499)]
        public virtual extern bool InitMachine(short MCID, MCUInitType InitVal = MCUInitType.mInitValA);
        
        [DispId(1610809500)]
        public virtual extern bool S_RESET(short MCID);
        
        /// <summary>
        /// This is the only method here that takes a string and no MCID.
        /// </summary>
        [DispId(1610809507)]
        public virtual extern bool SendUserCode([MarshalAs(UnmanagedType.BStr)] string CodeStr);
        
        /// <summary>
        /// If DisMode is omitted it is 0. nAddr is an int, while nCount is a short.
        /// </summary>
        [DispId(1610809508)]
        public virtual extern string getMemoryData(short MCID, int nAddr, short nCount, [Optional] short DisMode);
    }
    
    /// <summary>
    /// MCU初始化代码
    /// </summary>
    [Guid("07AFBC5F-7510-4EBF-88DD-5E7897FB3444")]
    public enum MCUInitType
    {
        
        mInitValL = 1,
        
        mInitValH = 2,
        
        /// <summary>
        /// This is the value InitMachine sends when no InitVal is given.
        /// </summary>
        mInitValA = 3,
    }
    
    /// <summary>
    /// 读取数据的方式
    /// </summary>
    [Guid("2690DB74-2CBB-40A6-B277-8E9AFF372E4C")]
    public enum InceptType
    {
        
        /// <summary>
        /// This is the default mode InceptAnnal uses.
        /// </summary>
        Inc_Note = 0,
        
        Inc_Count = 1,
        
        Inc_Cap = 2,
        
        Inc_NewCap = 3,
        
        Inc_Busy = 4,
        
        /// <summary>
        /// The value jumps to 99 here, so the values of this enum are not contiguous.
        /// </summary>
        Inc_Version = 99,

        /// <summary>
        /// 0x80 is 128, a value with only the high bit of a byte set.
        /// </summary>
        McAnswer = 0x80,
    }
    
    /// <summary>
    /// 语音播报语种类型
    /// </summary>
    [Guid("5B497A4D-8D41-4993-AF78-9BF1C504D3EC")]
    public enum LanguageType
    {

        /// <summary>
        /// The Guid on each enum lets it appear in the type library with a fixed identity.
        /// </summary>
        Lang_Auto = 0,
        
        Lang_GB = 1,
        
        Lang_BIG5 = 2,
    }
}
