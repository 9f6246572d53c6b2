/*
 * Declares the managed view of a COM component: a dual interface _SELNERA whose methods and
 * properties forward calls to the component, an IDispatch event interface __SELNERA with three
 * events, and one delegate type per event. Calls go from managed code through _SELNERA into the
 * COM object. Events come back through __SELNERA, which the sink helpers in EventProvider
 * implement and register with the component's connection point. Each helper then invokes one of
 * the delegate types declared at the end. Most methods take a short MCID first and return a bool
 * or a BSTR marshalled to a managed string, and every ref parameter marked In and Out is copied
 * back to the caller after the call.
 */
namespace AlveRel {
    /// <summary>
    /// Imported COM interface with no InterfaceType attribute, so the runtime treats it as dual and
    /// calls members through vtable slots in declaration order. Keep the member order, signatures
    /// and DispIds exactly as the component's type library defines them. Inserting, removing or
    /// reordering a member shifts every later slot and makes calls land on the wrong method.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("0E8AF685-D108-49C3-BB21-741D063C14B2")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4304)))]
    public interface _SELNERA {
        
        /// <summary>
        /// InternalCall with no body means the runtime forwards each call to the COM object. Return
        /// values and parameters are marshalled exactly as the attributes declare.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809441)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string ValToHex([System.Runtime.InteropServices.InAttribute()] double v, [System.Runtime.InteropServices.InAttribute()] short reLen, [System.Runtime.InteropServices.InAttribute()] bool bRev = true);
        
        /// <summary>
        /// MockKQ's DispId does not directly follow ValToHex's, and gaps like this recur further
        /// down, so DispIds cannot be assumed sequential when matching members to the type library.
        /// With no MarshalAs on the return, the bool result uses the COM interop default of
        /// VARIANT_BOOL, as do the other bool returns and parameters in this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809447)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool MockKQ([System.Runtime.InteropServices.InAttribute()] short MCID);
        
        /// <summary>
        /// Takes the same single MCID as MockKQ, but the result arrives as a BSTR that the
        /// marshaller copies into a managed string and then frees. A null BSTR from the component
        /// arrives as a null string, so callers should handle null as well as empty.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809448)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string TestKQJ([System.Runtime.InteropServices.InAttribute()] short MCID);
        
        /// <summary>
        /// AdminCode is Optional with no default value given, so a C# caller that leaves it out
        /// passes null, which marshals as a null BSTR. MCID is still required.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809449)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string MCU_SN([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string AdminCode);
        
        /// <summary>
        /// Parameter is an [In, Out] ref short, so the caller's value goes to the component and
        /// whatever the component writes is copied back into the same variable. Callers must pass
        /// an assignable variable. Unlike TimeAdjust and the methods that follow it, Parameter is
        /// not Optional and there is no bRead flag.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809450)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IOReSet([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short IOType, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short Parameter);
        
        /// <summary>
        /// Takes the same MCID and IOType as IOReSet, but here Parameter is passed in only. The
        /// bool result is the only thing the component returns, and the caller's variable is never
        /// changed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809451)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IoSet([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short IOType, [System.Runtime.InteropServices.InAttribute()] short Parameter);
        
        /// <summary>
        /// NewVal is an optional in/out short and bRead defaults to true, so a caller that omits
        /// bRead always sends true. EnrolModeSel, ContrastSet, VolumeAdjust and OutMode_TTS share
        /// this exact signature, and BackLight differs only in NewVal's type.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809454)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool TimeAdjust([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref short NewVal, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// Same signature as TimeAdjust, so only the slot position and DispId tell them apart.
        /// Swapping these two declarations would still compile, but each call would then reach the
        /// other method on the component.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809455)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool EnrolModeSel([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref short NewVal, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// Another member with the TimeAdjust signature. Like the others in this group, it depends
        /// on its position in the list because the compiler cannot catch a misplacement between
        /// identical signatures.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809456)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool ContrastSet([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref short NewVal, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// NewVal is a ref bool here rather than a short. It is marshalled as VARIANT_BOOL in both
        /// directions, so any nonzero value the component writes back arrives as true.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809457)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool BackLight([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool NewVal, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// Shares the TimeAdjust signature. NewVal is optional and in/out, and bRead is true unless
        /// the caller passes false.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809458)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool VolumeAdjust([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref short NewVal, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// The last member of the TimeAdjust-shaped group. Keep its position and DispId as they
        /// are, because inserting or moving a member here changes which method later calls reach.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809459)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool OutMode_TTS([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref short NewVal, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// Sound is optional with no stated default, so omitting it passes false.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809460)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool TextSend([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sTxt, [System.Runtime.InteropServices.InAttribute()] short Row, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] bool Sound);
        
        /// <summary>
        /// MusicID is an in/out ref short without Optional, so every call must supply a variable,
        /// and its value may change on return. In WriteDiabolo, by contrast, MusicID is an in-only
        /// value that defaults to 0.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809461)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool MusicTest([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short MusicID);
        
        /// <summary>
        /// UserData is an in-only BSTR and the result is a separate BSTR string. bRead defaults to
        /// true when omitted. The three Door...Group methods after this one have exactly the same
        /// signature.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809462)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string DoorTimeGroup([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string UserData, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// Identical in shape to DoorTimeGroup. Because the signatures match, a misplaced
        /// declaration would compile and still call the wrong slot, so this member has to stay
        /// where it is.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809463)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string DoorZoneGroup([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string UserData, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// Same signature as DoorTimeGroup. UserData is never written back, and any data the
        /// component reports comes only through the returned string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809464)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string DoorHolidayGroup([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string UserData, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// The last of the four identically shaped Door...Group members. bRead is still true unless
        /// the caller passes false explicitly.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809465)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string DoorGGroup([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string UserData, [System.Runtime.InteropServices.InAttribute()] bool bRead = true);
        
        /// <summary>
        /// OpenTime is an in-only short, so it is limited to -32768 through 32767. WriteOpenDoor
        /// takes the same two arguments and differs only in its slot and DispId.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809466)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool OpenDoor([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short OpenTime);
        
        /// <summary>
        /// Has the same parameter list as OpenDoor. ReadOpenDoor below returns a short, the same
        /// type as OpenTime here.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809467)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool WriteOpenDoor([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short OpenTime);
        
        /// <summary>
        /// Returns a short rather than a success flag, so failure cannot be told apart from a value
        /// by the return type alone.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809468)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ReadOpenDoor([System.Runtime.InteropServices.InAttribute()] short MCID);
        
        /// <summary>
        /// DOp defaults to true and MusicID to 0. Callers that omit them always send these values.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809469)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool WriteDiabolo([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short DNumber, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string DDTime, [System.Runtime.InteropServices.InAttribute()] short DLTime, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string DWeek, [System.Runtime.InteropServices.InAttribute()] bool DOp = true, [System.Runtime.InteropServices.InAttribute()] short MusicID = 0);
        
        /// <summary>
        /// Takes the same MCID and DNumber as WriteDiabolo, but returns a single BSTR string
        /// instead of taking DDTime, DLTime and DWeek as separate arguments.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809470)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string ReadDiabolo([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short DNumber);
        
        /// <summary>
        /// UnmanagedType.Struct marshals the object as a VARIANT. Any type the runtime can wrap in
        /// a VARIANT is accepted here, and the component decides what it will take.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809471)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool TimeUp([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object KQJTime);
        
        /// <summary>
        /// nPort is a short, so like sPort in HostSetup it cannot carry values above 32767, whereas
        /// getClientAddr takes its port as an int. nIp and nPwd are in-only BSTRs.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809472)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IPUp([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string nIp, [System.Runtime.InteropServices.InAttribute()] short nPort, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string nPwd);
        
        /// <summary>
        /// NewID is passed as a VARIANT, as in TimeUp.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809473)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IDUp([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object NewID);
        
        /// <summary>
        /// KQJBaud is a 32-bit int, while most other numeric arguments are 16-bit shorts.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809474)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool BaudUp([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] int KQJBaud);
        
        /// <summary>
        /// Server_Port is a 32-bit int, unlike the short ports in IPUp and HostSetup, so port
        /// numbers above 32767 can be passed here. Server_Host is an in-only BSTR, and the result
        /// is returned as a new string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809476)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string getClientAddr([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string Server_Host, [System.Runtime.InteropServices.InAttribute()] int Server_Port);
        
        /// <summary>
        /// sPort defaults to 8788 through DefaultParameterValue, so an omitted port always sends
        /// that value. A short holds at most 32767, so larger port numbers cannot be passed here.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809477)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool HostSetup([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sIp, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(((short)(8788)))] short sPort, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string HostName);
        
        /// <summary>
        /// PwdV is passed in only, so the caller's string is never replaced. CardPwdSet, by
        /// contrast, takes hexPwd as in/out and may overwrite the caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809478)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool WritePwd([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string PwdV);
        
        /// <summary>
        /// The count comes back as a 32-bit int, even though MCID and most other values are shorts.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809479)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        int EnrolCardCount([System.Runtime.InteropServices.InAttribute()] short MCID);
        
        /// <summary>
        /// DoorGroupA, DoorGroupB and InfoGroup default to 0 when omitted. tName is optional and
        /// receives its default value if left out.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809480)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool EnrolCard([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string CardID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string tName, [System.Runtime.InteropServices.InAttribute()] short DoorGroupA = 0, [System.Runtime.InteropServices.InAttribute()] short DoorGroupB = 0, [System.Runtime.InteropServices.InAttribute()] short InfoGroup = 0);
        
        /// <summary>
        /// Takes the same CardID BSTR as EnrolCard and EnrolCardRead, with no optional arguments,
        /// so MCID and CardID must both be supplied.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809481)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool EnrolCardDel([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string CardID);
        
        /// <summary>
        /// tName is an in/out BSTR, so the string passed in can be replaced by the component's
        /// value on return.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809482)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool EnrolCardRead([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string CardID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string tName);
        
        /// <summary>
        /// iCount is optional and becomes 0 when omitted. LastNote is returned by reference, and
        /// bSynchro defaults to true.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809487)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool InceptCmd([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] int iCount, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string LastNote, [System.Runtime.InteropServices.InAttribute()] bool bSynchro = true);
        
        /// <summary>
        /// Returns a VARIANT as object. Callers must inspect its runtime type before using it. Both
        /// parameters have defaults: Inc_Note and 1.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809488)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object InceptAnnal([System.Runtime.InteropServices.InAttribute()] AlveRel.InceptType IncMode = AlveRel.InceptType.Inc_Note, [System.Runtime.InteropServices.InAttribute()] int Amount = 1);
        
        /// <summary>
        /// cval defaults to 6 when omitted.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809489)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool OpenLineKQ([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short cval = 6);
        
        /// <summary>
        /// Only MCID is passed, so the returned bool is the only information the caller gets back.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809490)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool ClearData([System.Runtime.InteropServices.InAttribute()] short MCID);
        
        /// <summary>
        /// StartHour and EndHour are 32-bit floats, so fractional hours can be passed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809491)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool InfoWrite([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short DNumber, [System.Runtime.InteropServices.InAttribute()] float StartHour, [System.Runtime.InteropServices.InAttribute()] float EndHour, [System.Runtime.InteropServices.InAttribute()] short State, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string DWeek, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string StrInfo);
        
        /// <summary>
        /// Takes MCID and DNumber like InfoWrite, but returns a single BSTR string instead of the
        /// separate hour, state, week and text fields that InfoWrite receives.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809492)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string InfoRead([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] short DNumber);
        
        /// <summary>
        /// SectorAdr is a byte, which limits it to 0 to 255. reCardId is an optional in/out BSTR,
        /// and AUTH_LB becomes false when omitted.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809494)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool CardPwdAuthentication([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] byte SectorAdr, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string hexPwd, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string reCardId, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] bool AUTH_LB);
        
        /// <summary>
        /// BlockAdr is a byte, so only 0 through 255 can be passed, and a wider value has to be
        /// cast explicitly. The result comes back as a BSTR converted to a managed string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809495)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string CardDataRead([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] byte BlockAdr);
        
        /// <summary>
        /// hexData is in/out, so the caller's string can be replaced on return. Pass a variable,
        /// not a value that must stay unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809496)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool CardDataWrite([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] byte BlockAdr, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string hexData);
        
        /// <summary>
        /// hexPwd is in/out in the same way as hexData in CardDataWrite.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809497)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool CardPwdSet([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string hexPwd);
        
        /// <summary>
        /// hexData is in/out by reference, as in CardDataWrite, so the caller's string may be
        /// replaced. SectorAdr is a byte limited to 0 through 255, as in CardPwdAuthentication.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809498)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool CardSetting([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] byte SectorAdr, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string hexData);
        
        /// <summary>
        /// InitVal defaults to mInitValA when omitted.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809499)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool InitMachine([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] AlveRel.MCUInitType InitVal = AlveRel.MCUInitType.mInitValA);
        
        /// <summary>
        /// Takes only MCID, like MockKQ and ClearData. The result is a bool marshalled as
        /// VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809500)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool S_RESET([System.Runtime.InteropServices.InAttribute()] short MCID);
        
        /// <summary>
        /// This is the only method here that takes no MCID.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809507)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool SendUserCode([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string CodeStr);
        
        /// <summary>
        /// nAddr is a 32-bit address and nCount is a 16-bit count. DisMode is optional and becomes
        /// 0 when omitted.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809508)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string getMemoryData([System.Runtime.InteropServices.InAttribute()] short MCID, [System.Runtime.InteropServices.InAttribute()] int nAddr, [System.Runtime.InteropServices.InAttribute()] short nCount, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] short DisMode);
        
        // Members added after the type library's last slot, so no existing slot moves.
        [System.Runtime.InteropServices.DispIdAttribute(0x400300d6)]
        int InputDelay { get; set; }
        
        /// <summary>
        /// A read-write bool property. Each get and set accessor takes its own vtable slot, so
        /// removing either accessor would shift every member declared after it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x400300d7)]
        bool CancelWork { get; set; }
        
        /// <summary>
        /// Has no MarshalAs, so the string uses the default COM interface string marshalling, which
        /// is BSTR, in both the getter and the setter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x400300d8)]
        string ServerHost { get; set; }
        
        /// <summary>
        /// A 32-bit int, so unlike the short port parameters of HostSetup and IPUp it can hold any
        /// TCP port number.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x400300d9)]
        int ServerPort { get; set; }
        
        /// <summary>
        /// A read-write int. get_GetErrMessage further down takes an int Err_Number of the same
        /// type.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x400300da)]
        int ErrNumber { get; set; }
        
        /// <summary>
        /// A read-write 32-bit int, the same type as Send_Id in the SendACKEvent event.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x400300db)]
        int SendDaId { get; set; }
        
        /// <summary>
        /// From here on the DispIds decrease as the declarations go down. DispId order therefore
        /// does not follow declaration order, and only the declaration order determines vtable
        /// slots.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300e2)]
        bool Help { get; set; }
        
        /// <summary>
        /// CardLength is a 16-bit short, so it is limited to -32768 through 32767.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300e0)]
        short CardLength { get; set; }
        
        /// <summary>
        /// Has only a getter, so it occupies a single slot. Adding a setter would insert a slot and
        /// shift every later member.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300df)]
        bool PassOK { get; }
        
        /// <summary>
        /// Marshalled as the underlying integer of LanguageType, so the numeric values of that
        /// enum's members are what the component actually receives.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300de)]
        AlveRel.LanguageType Language { get; set; }
        
        /// <summary>
        /// Uses the ConnectType enum declared next to the event provider. Any int cast to
        /// ConnectType also passes through unchanged, since neither C# nor the marshaller restricts
        /// it to the four named values.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300dd)]
        AlveRel.ConnectType ConnectMode { get; set; }
        
        /// <summary>
        /// A read-write string marshalled as a BSTR. Reading it returns a new managed string each
        /// time.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300dc)]
        string ConnectPwd { get; set; }
        
        /// <summary>
        /// A read-write string using the default BSTR marshalling, like ServerHost above.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300db)]
        string RemoteHost { get; set; }
        
        /// <summary>
        /// A 32-bit int, so it holds any port number, unlike the short-typed port parameters
        /// elsewhere in this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300da)]
        int RemotePort { get; set; }
        
        /// <summary>
        /// A read-write bool marshalled as VARIANT_BOOL. Both accessors keep their fixed slots.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300d9)]
        bool PortOpen { get; set; }
        
        /// <summary>
        /// A 16-bit short, the same width as MCID and most method arguments.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300d8)]
        short CommPort { get; set; }
        
        /// <summary>
        /// A read-write string using the default BSTR marshalling.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300d7)]
        string CommSettings { get; set; }
        
        /// <summary>
        /// The last property, declared with the lowest DispId in this descending group. Any new
        /// member added after it shifts nothing above.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x680300d6)]
        bool OnlineKQ { get; set; }
        
        /// <summary>
        /// Declared as an ordinary method taking Err_Number rather than as a property, so C#
        /// callers invoke get_GetErrMessage(n) directly. Unlike the members above it carries no
        /// DispId attribute, and calls through this interface reach it by slot position.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string get_GetErrMessage([System.Runtime.InteropServices.InAttribute()] int Err_Number);
        
        /// <summary>
        /// bytes is a ref System.Array marked In and Out, so the component may replace the caller's
        /// array with a different one. Callers should check the returned array's length and element
        /// type rather than rely on what they passed in.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void InputByte([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Array bytes);
    }
    
    /// <summary>
    /// Outgoing event interface. It is dispatch-only, so the component raises events by DispId 1 to
    /// 3, and those DispIds must stay as they are for events to arrive. Member order does not
    /// matter for IDispatch calls.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("B9FBEA88-73E6-40AA-A316-A3F6A3BFBD42")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4240)))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface __SELNERA {
        
        /// <summary>
        /// Respond and sTxt are in/out, so values a handler assigns to them are marshalled back to
        /// the component after the event returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void InputEventRe([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string StrNote, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short Respond, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sTxt);
        
        /// <summary>
        /// StrNote arrives as a BSTR converted to a managed string, and the two counts arrive as
        /// 32-bit ints. The sink helper forwards this event only when its ProgressEvent delegate
        /// field is set.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ProgressEvent([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string StrNote, [System.Runtime.InteropServices.InAttribute()] int nCount, [System.Runtime.InteropServices.InAttribute()] int AllCount);
        
        /// <summary>
        /// Send_Id and ErrId are 32-bit ints passed in only. Nothing is returned to the component.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SendACKEvent([System.Runtime.InteropServices.InAttribute()] int Send_Id, [System.Runtime.InteropServices.InAttribute()] int ErrId);
    }
    
    /// <summary>
    /// Each delegate must match its event method in __SELNERA parameter for parameter, including
    /// ref and marshalling, or handlers cannot be bound. ComVisible(false) keeps the delegates out
    /// of any type library exported from this assembly.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __SELNERA_InputEventReEventHandler([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string StrNote, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short Respond, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sTxt);

    /// <summary>
    /// Both counts are passed in only, so a handler cannot change them.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __SELNERA_ProgressEventEventHandler([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string StrNote, [System.Runtime.InteropServices.InAttribute()] int nCount, [System.Runtime.InteropServices.InAttribute()] int AllCount);

    /// <summary>
    /// Same signature as SendACKEvent: two ints passed in only.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __SELNERA_SendACKEventEventHandler([System.Runtime.InteropServices.InAttribute()] int Send_Id, [System.Runtime.InteropServices.InAttribute()] int ErrId);
}
