/*
 * Exposes a COM control to Windows Forms as an AxHost subclass. AttachInterfaces casts the hosted
 * object to the _SELNERA interface and stores it in ocx, and every property and method afterwards
 * forwards to that reference, throwing InvalidActiveXStateException while it is null. CreateSink
 * advises an AxSPKQJ3EventMulticaster on the control's __SELNERA source interface. The multicaster
 * calls back into the internal RaiseOn* methods, which invoke whatever handlers were added through
 * the three public events, and DetachSink disconnects that cookie again. Many methods come in
 * pairs: the shorter overload fills the trailing parameters with fixed values and either calls ocx
 * directly or goes through reflection, which gives up any by-ref results.
 */
namespace AxAlveRel
{
    using AlveRel;
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    /// <summary>
    /// Wraps the vendor ActiveX terminal control. Every member forwards to the COM interface held
    /// in ocx, and the three events are relayed from the COM connection point through
    /// AxSPKQJ3EventMulticaster.
    /// </summary>
    [AxHost.ClsidAttribute("{7d751462-95a6-44a8-afa3-a75fd90280e0}"), DefaultEvent("InputEventRe"), DesignTimeVisible(true)]
    public class AxSPKQJ3 : AxHost
    {
        /// <summary>
        /// Typed COM reference that only AttachInterfaces assigns. Besides being the null check
        /// every member makes, it is the target object handed to MethodInfo.Invoke in the
        /// reflection-based overloads, and the source object CreateSink advises for events.
        /// </summary>
        private _SELNERA ocx;
        /// <summary>
        /// Sink object for the control's events. CreateSink builds it with a reference back to this
        /// wrapper so it can reach the RaiseOn* methods, and it is assigned before the cookie, so
        /// it can be non-null even when advising failed.
        /// </summary>
        private AxSPKQJ3EventMulticaster eventMulticaster;
        /// <summary>
        /// Connection produced by advising the sink, kept so DetachSink can unadvise. It stays null
        /// if the ConnectionPointCookie constructor threw, and nothing sets it back to null after
        /// Disconnect.
        /// </summary>
        private ConnectionPointCookie cookie;
        /// <summary>
        /// Backing delegate for InputEventRe. It is null until the first handler is added and
        /// becomes null again once the last one is removed, which is why RaiseOnInputEventRe tests
        /// it before calling.
        /// </summary>
        private __SPKQJ3_InputEventReEventHandler InputEventReEvent;
        /// <summary>
        /// Backing delegate for ProgressEvent, with the same null-until-subscribed rule as
        /// InputEventReEvent.
        /// </summary>
        private __SPKQJ3_ProgressEventEventHandler ProgressEventEvent;
        /// <summary>
        /// Backing delegate for SendACKEvent, with the same null-until-subscribed rule as the other
        /// two.
        /// </summary>
        private __SPKQJ3_SendACKEventEventHandler SendACKEventEvent;

        /// <summary>
        /// The CLSID passed to the base constructor must match the ClsidAttribute above, or the
        /// host creates a different control from the one the designer describes.
        /// </summary>
        public AxSPKQJ3() : base("7d751462-95a6-44a8-afa3-a75fd90280e0")
        {
        }

        /// <summary>
        /// Like every property in this class, DesignerSerializationVisibility.Hidden stops the
        /// designer from generating code that assigns this value, so it has to be set in code once
        /// the control exists. The DispId attribute carries the control's dispatch id for the
        /// member.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x400300d6)]
        public virtual int InputDelay
        {
            // The wrapper keeps no copy of any property, so each read is a fresh call into the
            // control through ocx.
            get
            {
                // Every property and method checks ocx first. It is null before the control's
                // interfaces are attached and stays null if attaching failed.
                if (this.ocx == null)
                {
                    // The exception names both the member and the kind of access, so a failed get
                    // can be told apart from a failed set on the same property.
                    throw new AxHost.InvalidActiveXStateException("InputDelay", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.InputDelay;
            }
            // Assigning before AttachInterfaces has run throws instead of storing the value for
            // later, so initialisation code must wait until the control is attached.
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("InputDelay", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.InputDelay = value;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x400300d7)]
        public virtual bool CancelWork
        {
            // Returns whatever the control reports; the wrapper applies nothing beyond the interop
            // marshalling of the interface's bool.
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CancelWork", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CancelWork;
            }
            // The flag goes to the control and nothing else; this class does not read it back or
            // act on it.
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CancelWork", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CancelWork = value;
            }
        }

        /// <summary>
        /// Host strings, including null or empty ones, go to the control without any validation
        /// here.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x400300d8)]
        public virtual string ServerHost
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ServerHost", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ServerHost;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ServerHost", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ServerHost = value;
            }
        }

        /// <summary>
        /// Typed int, while HostSetup and IPUp take their ports as short; a value above 32767 fits
        /// this property but cannot be passed to those two methods.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x400300d9)]
        public virtual int ServerPort
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ServerPort", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ServerPort;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ServerPort", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ServerPort = value;
            }
        }

        /// <summary>
        /// Writable as well as readable. Pass the number to get_GetErrMessage(int) to turn it into
        /// text.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x400300da)]
        public virtual int ErrNumber
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ErrNumber", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ErrNumber;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ErrNumber", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ErrNumber = value;
            }
        }

        /// <summary>
        /// Another pass-through int; its valid range is decided by the control, since no check is
        /// made here.
        /// </summary>
        [DispId(0x400300db), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int SendDaId
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("SendDaId", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SendDaId;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("SendDaId", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SendDaId = value;
            }
        }

        /// <summary>
        /// A plain bool forwarded in both directions with no local state.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300e2)]
        public virtual bool Help
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Help", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Help;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Help", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Help = value;
            }
        }

        /// <summary>
        /// Typed short on the interface, so a caller holding an int must narrow it explicitly
        /// before assigning, and values outside the short range cannot be represented.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300e0)]
        public virtual short CardLength
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CardLength", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CardLength;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CardLength", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CardLength = value;
            }
        }

        /// <summary>
        /// Read-only: there is no setter.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300df)]
        public virtual bool PassOK
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("PassOK", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PassOK;
            }
        }

        /// <summary>
        /// Uses the LanguageType enum from the interop assembly. A C# enum can hold any value of
        /// its underlying type, and the wrapper does not reject undefined values, so they reach the
        /// control as they are.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300de)]
        public virtual LanguageType Language
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Language", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Language;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("Language", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Language = value;
            }
        }

        /// <summary>
        /// Same enum rule as Language: undefined ConnectType values are not filtered before being
        /// forwarded.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300dd)]
        public virtual ConnectType ConnectMode
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ConnectMode", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ConnectMode;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ConnectMode", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ConnectMode = value;
            }
        }

        /// <summary>
        /// This value is forwarded to the control unchanged.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300dc)]
        public virtual string ConnectPwd
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ConnectPwd", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ConnectPwd;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("ConnectPwd", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ConnectPwd = value;
            }
        }

        /// <summary>
        /// A separate host and port pair from ServerHost and ServerPort; the wrapper stores neither
        /// pair, and both live only in the control.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300db)]
        public virtual string RemoteHost
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("RemoteHost", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RemoteHost;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("RemoteHost", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RemoteHost = value;
            }
        }

        /// <summary>
        /// Typed int like ServerPort, not short like the port parameters of HostSetup and IPUp.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300da)]
        public virtual int RemotePort
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("RemotePort", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RemotePort;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("RemotePort", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RemotePort = value;
            }
        }

        /// <summary>
        /// Hidden from the property grid and not serialised, so the port state is only ever set at
        /// run time.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x680300d9)]
        public virtual bool PortOpen
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("PortOpen", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PortOpen;
            }
            // Whatever the control does on assignment runs synchronously inside this call, and any
            // exception it raises propagates from the setter, because nothing here catches it.
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("PortOpen", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PortOpen = value;
            }
        }

        /// <summary>
        /// Typed short; the value is forwarded without any range check.
        /// </summary>
        [DispId(0x680300d8), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short CommPort
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CommPort", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CommPort;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CommPort", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CommPort = value;
            }
        }

        /// <summary>
        /// The settings go to the control as a single string whose format is not checked here.
        /// </summary>
        [DispId(0x680300d7), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string CommSettings
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CommSettings", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CommSettings;
            }
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("CommSettings", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CommSettings = value;
            }
        }

        /// <summary>
        /// Hidden from the property grid like PortOpen; set it only at run time.
        /// </summary>
        [DispId(0x680300d6), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool OnlineKQ
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("OnlineKQ", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.OnlineKQ;
            }
            // As with PortOpen, exceptions raised by the control on assignment reach the caller
            // unchanged.
            set
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("OnlineKQ", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.OnlineKQ = value;
            }
        }

        /// <summary>
        /// Handlers can be attached at any time, but they only run once CreateSink has connected
        /// the multicaster, so a handler added before the control is created waits until the
        /// connection is made.
        /// </summary>
        public event __SPKQJ3_InputEventReEventHandler InputEventRe
        {
            // Synchronized accessors lock on this instance, so handler lists can be changed from
            // any thread without losing updates.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Delegate.Combine builds a new invocation list, so adding the same handler twice
                // makes it run twice for each event.
                this.InputEventReEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                // Removal takes out the last matching occurrence only; removing a handler that was
                // never added leaves the list unchanged.
                this.InputEventReEvent -= value;
            }
        }

        /// <summary>
        /// Same accessor pattern as InputEventRe, stored in ProgressEventEvent and raised from
        /// RaiseOnProgressEvent.
        /// </summary>
        public event __SPKQJ3_ProgressEventEventHandler ProgressEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.ProgressEventEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.ProgressEventEvent -= value;
            }
        }

        /// <summary>
        /// Same accessor pattern again, stored in SendACKEventEvent and raised from
        /// RaiseOnSendACKEvent.
        /// </summary>
        public event __SPKQJ3_SendACKEventEventHandler SendACKEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.SendACKEventEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.SendACKEventEvent -= value;
            }
        }

        /// <summary>
        /// The boxed arguments must already have the parameter types: reflection's default binding
        /// widens primitives but does not narrow them, so mCID stays a short here and both flags
        /// are bool.
        /// </summary>
        public virtual bool BackLight(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("BackLight", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The short overloads that call through reflection pass the COM interface's remaining
            // parameters with fixed values. With reflection Invoke, any value the control writes
            // back into a by-ref slot goes into this array and is dropped; only the return value
            // reaches the caller. Exceptions from the control arrive wrapped in
            // TargetInvocationException, not raised directly as in the full overloads.
            object[] parameters = new object[] { mCID, false, true };
            // Here newVal is false and bRead is true, so the value read back lands in the
            // discarded array. Callers that need the backlight state must use the three-argument
            // overload.
            return (bool) typeof(_SELNERA).GetMethod("BackLight").Invoke(this.ocx, parameters);
        }

        public virtual bool BackLight(short mCID, ref bool newVal, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("BackLight", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Full overloads like this one call the interface directly, so by-ref results reach
            // the caller and COM exceptions are not wrapped.
            return this.ocx.BackLight(mCID, ref newVal, bRead);
        }

        /// <summary>
        /// hexData is passed by reference, so the string variable the caller passes may come back
        /// replaced by the control; keep a copy if the original text is needed afterwards.
        /// </summary>
        public virtual bool CardDataWrite(short mCID, byte blockAdr, ref string hexData)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("CardDataWrite", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CardDataWrite(mCID, blockAdr, ref hexData);
        }

        public virtual bool CardPwdAuthentication(short mCID, byte sectorAdr, string hexPwd)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("CardPwdAuthentication", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The empty reCardId and the false aUTH_LB are fixed defaults. Whatever card id the
            // control returns by reference is dropped, so use the full overload to get it.
            object[] parameters = new object[] { mCID, sectorAdr, hexPwd, "", false };
            // GetMethod looks the name up on the _SELNERA interface type and not on this class, so
            // the wrapper's own overloads with the same name play no part in that lookup.
            return (bool) typeof(_SELNERA).GetMethod("CardPwdAuthentication").Invoke(this.ocx, parameters);
        }

        public virtual bool CardPwdAuthentication(short mCID, byte sectorAdr, string hexPwd, ref string reCardId, bool aUTH_LB)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("CardPwdAuthentication", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CardPwdAuthentication(mCID, sectorAdr, hexPwd, ref reCardId, aUTH_LB);
        }

        /// <summary>
        /// hexPwd is passed by reference, so the control can write a value back into the caller's
        /// variable.
        /// </summary>
        public virtual bool CardPwdSet(short mCID, ref string hexPwd)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("CardPwdSet", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CardPwdSet(mCID, ref hexPwd);
        }

        /// <summary>
        /// hexData is by reference here as well, so the caller's string may be changed by the call.
        /// </summary>
        public virtual bool CardSetting(short mCID, byte sectorAdr, ref string hexData)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("CardSetting", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CardSetting(mCID, sectorAdr, ref hexData);
        }

        /// <summary>
        /// The control's string is returned unchanged, so an empty or null result reaches the
        /// caller and has to be checked there.
        /// </summary>
        public virtual string CardDataRead(short mCID, byte blockAdr)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("CardDataRead", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CardDataRead(mCID, blockAdr);
        }

        /// <summary>
        /// The bool comes straight from the control; the wrapper adds no retry or confirmation of
        /// its own.
        /// </summary>
        public virtual bool ClearData(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("ClearData", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearData(mCID);
        }

        public virtual bool ContrastSet(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("ContrastSet", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Passes zero as newVal and true as bRead. The contrast value read back is discarded;
            // only success is returned.
            object[] parameters = new object[] { mCID, (short) 0, true };
            // The cast to short in the array matters: a boxed int 0 would not convert to the short
            // newVal parameter, and Invoke would throw ArgumentException before reaching the
            // control.
            return (bool) typeof(_SELNERA).GetMethod("ContrastSet").Invoke(this.ocx, parameters);
        }

        public virtual bool ContrastSet(short mCID, ref short newVal, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("ContrastSet", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ContrastSet(mCID, ref newVal, bRead);
        }

        /// <summary>
        /// AxHost calls this to hook up events. The cookie is built on ocx, the object
        /// AttachInterfaces stored, and because the sink is assigned first, eventMulticaster can be
        /// set while cookie is still null.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                // The multicaster is created before the cookie because the connection point needs
                // a live sink object to advise.
                this.eventMulticaster = new AxSPKQJ3EventMulticaster(this);
                // Advising on the __SELNERA source interface is what makes the control's events
                // reach RaiseOn* below. If this throws, the exception is swallowed, the control
                // still works for calls, and no InputEventRe, ProgressEvent or SendACKEvent
                // handler is ever invoked.
                this.cookie = new ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(__SELNERA));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// The result is handed back as object with no conversion, so callers must cast it to
        /// whatever type the control produces.
        /// </summary>
        public virtual object InceptAnnal()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InceptAnnal", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Calls the control directly, not through reflection, with the Inc_Note mode and an
            // amount of 1.
            return this.ocx.InceptAnnal(InceptType.Inc_Note, 1);
        }

        /// <summary>
        /// incMode and amount go straight through; a zero or negative amount is not rejected here.
        /// </summary>
        public virtual object InceptAnnal(InceptType incMode, int amount)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InceptAnnal", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InceptAnnal(incMode, amount);
        }

        public virtual bool InceptCmd(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InceptCmd", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Passes a count of zero, an empty lastNote and bSynchro true. Any lastNote written
            // back by the control is dropped.
            object[] parameters = new object[] { mCID, 0, "", true };
            // The boxed 0 is an int, which matches the int iCount parameter, so unlike the short
            // defaults elsewhere it needs no cast.
            return (bool) typeof(_SELNERA).GetMethod("InceptCmd").Invoke(this.ocx, parameters);
        }

        /// <summary>
        /// lastNote is by reference, so this is the form in which the caller can see what the
        /// control writes into it.
        /// </summary>
        public virtual bool InceptCmd(short mCID, int iCount, ref string lastNote, bool bSynchro)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InceptCmd", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InceptCmd(mCID, iCount, ref lastNote, bSynchro);
        }

        public virtual bool HostSetup(short mCID, string sIp)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("HostSetup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Fills in a fixed port value and an empty host name. Callers that need another port
            // must use the four-argument overload.
            object[] parameters = new object[] { mCID, sIp, (short) 8788, "" };
            // The port value is boxed as short to fit the short sPort parameter, for the same
            // binding reason as the other short defaults.
            return (bool) typeof(_SELNERA).GetMethod("HostSetup").Invoke(this.ocx, parameters);
        }

        /// <summary>
        /// sPort is a short, so ports above 32767 cannot be passed through this method.
        /// </summary>
        public virtual bool HostSetup(short mCID, string sIp, short sPort, string hostName)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("HostSetup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.HostSetup(mCID, sIp, sPort, hostName);
        }

        /// <summary>
        /// pwdV is passed by value, so nothing is written back into the caller's string.
        /// </summary>
        public virtual bool WritePwd(short mCID, string pwdV)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("WritePwd", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.WritePwd(mCID, pwdV);
        }

        /// <summary>
        /// newID is typed object, so any boxed value is accepted here and converted by COM interop;
        /// whether the control accepts that kind of value is decided on its side.
        /// </summary>
        public virtual bool IDUp(short mCID, object newID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("IDUp", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.IDUp(mCID, newID);
        }

        /// <summary>
        /// kQJBaud is an int passed by value; the wrapper makes no comparison with CommSettings or
        /// any other property.
        /// </summary>
        public virtual bool BaudUp(short mCID, int kQJBaud)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("BaudUp", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.BaudUp(mCID, kQJBaud);
        }

        /// <summary>
        /// parameter is by reference, unlike in IoSet, so the control can return a value through
        /// the caller's variable.
        /// </summary>
        public virtual bool IOReSet(short mCID, short iOType, ref short parameter)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("IOReSet", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.IOReSet(mCID, iOType, ref parameter);
        }

        /// <summary>
        /// Same first two arguments as IOReSet, but parameter goes by value and nothing comes back
        /// except the bool.
        /// </summary>
        public virtual bool IoSet(short mCID, short iOType, short parameter)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("IoSet", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.IoSet(mCID, iOType, parameter);
        }

        /// <summary>
        /// nPort is a short here too, and the address and password strings are forwarded unchanged.
        /// </summary>
        public virtual bool IPUp(short mCID, string nIp, short nPort, string nPwd)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("IPUp", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.IPUp(mCID, nIp, nPort, nPwd);
        }

        /// <summary>
        /// dNumber selects the entry on the control side; the string result is returned as is,
        /// including null.
        /// </summary>
        public virtual string InfoRead(short mCID, short dNumber)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InfoRead", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InfoRead(mCID, dNumber);
        }

        /// <summary>
        /// startHour and endHour are floats forwarded unchanged; no check that the start comes
        /// before the end is made here.
        /// </summary>
        public virtual bool InfoWrite(short mCID, short dNumber, float startHour, float endHour, short state, string dWeek, string strInfo)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InfoWrite", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InfoWrite(mCID, dNumber, startHour, endHour, state, dWeek, strInfo);
        }

        /// <summary>
        /// bytes is passed by reference, so the control may replace the array the caller holds.
        /// </summary>
        public virtual void InputByte(ref Array bytes)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InputByte", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.InputByte(ref bytes);
        }

        /// <summary>
        /// The bool result comes directly from the control, and a failure inside it propagates as
        /// an exception.
        /// </summary>
        public virtual bool S_RESET(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("S_RESET", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.S_RESET(mCID);
        }

        public virtual bool EnrolCard(short mCID, string cardID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnrolCard", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Enrols with an empty name and door groups A and B and info group all zero. To assign
            // groups, call the six-argument overload.
            object[] parameters = new object[] { mCID, cardID, "", (short) 0, (short) 0, (short) 0 };
            // Each of the three zero defaults is boxed as short to match the short group
            // parameters, while the empty name is a plain string.
            return (bool) typeof(_SELNERA).GetMethod("EnrolCard").Invoke(this.ocx, parameters);
        }

        public virtual bool EnrolCard(short mCID, string cardID, string tName, short doorGroupA, short doorGroupB, short infoGroup)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnrolCard", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.EnrolCard(mCID, cardID, tName, doorGroupA, doorGroupB, infoGroup);
        }

        /// <summary>
        /// cardID passes through unchanged, and the result is whatever the control reports for that
        /// id.
        /// </summary>
        public virtual bool EnrolCardDel(short mCID, string cardID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnrolCardDel", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.EnrolCardDel(mCID, cardID);
        }

        public virtual bool EnrolCardRead(short mCID, string cardID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnrolCardRead", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // tName is passed empty and any name the control returns for the card is dropped; the
            // result only says whether the read succeeded.
            object[] parameters = new object[] { mCID, cardID, "" };
            return (bool) typeof(_SELNERA).GetMethod("EnrolCardRead").Invoke(this.ocx, parameters);
        }

        public virtual bool EnrolCardRead(short mCID, string cardID, ref string tName)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnrolCardRead", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.EnrolCardRead(mCID, cardID, ref tName);
        }

        /// <summary>
        /// Returns the count the control reports; it is not cached, so each call queries the
        /// control again.
        /// </summary>
        public virtual int EnrolCardCount(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnrolCardCount", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.EnrolCardCount(mCID);
        }

        public virtual bool EnrolModeSel(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnrolModeSel", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Passes zero and bRead true. The mode read back is discarded, so this overload
            // reports success only.
            object[] parameters = new object[] { mCID, (short) 0, true };
            return (bool) typeof(_SELNERA).GetMethod("EnrolModeSel").Invoke(this.ocx, parameters);
        }

        public virtual bool EnrolModeSel(short mCID, ref short newVal, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnrolModeSel", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.EnrolModeSel(mCID, ref newVal, bRead);
        }

        public virtual string DoorGGroup(short mCID, string userData)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DoorGGroup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The two-argument Door*Group overloads always pass bRead true, so they only read.
            // Writing needs the three-argument form with bRead false.
            return this.ocx.DoorGGroup(mCID, userData, true);
        }

        /// <summary>
        /// With bRead false this form writes userData; in either mode the string result comes from
        /// the control.
        /// </summary>
        public virtual string DoorGGroup(short mCID, string userData, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DoorGGroup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DoorGGroup(mCID, userData, bRead);
        }

        /// <summary>
        /// Read-only shorthand built the same way as the two-argument DoorGGroup.
        /// </summary>
        public virtual string DoorHolidayGroup(short mCID, string userData)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DoorHolidayGroup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DoorHolidayGroup(mCID, userData, true);
        }

        public virtual string DoorHolidayGroup(short mCID, string userData, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DoorHolidayGroup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DoorHolidayGroup(mCID, userData, bRead);
        }

        /// <summary>
        /// Read-only shorthand; use the three-argument form to write time group data.
        /// </summary>
        public virtual string DoorTimeGroup(short mCID, string userData)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DoorTimeGroup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DoorTimeGroup(mCID, userData, true);
        }

        public virtual string DoorTimeGroup(short mCID, string userData, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DoorTimeGroup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DoorTimeGroup(mCID, userData, bRead);
        }

        /// <summary>
        /// Read-only shorthand; use the three-argument form to write zone group data.
        /// </summary>
        public virtual string DoorZoneGroup(short mCID, string userData)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DoorZoneGroup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DoorZoneGroup(mCID, userData, true);
        }

        public virtual string DoorZoneGroup(short mCID, string userData, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DoorZoneGroup", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DoorZoneGroup(mCID, userData, bRead);
        }

        /// <summary>
        /// AxHost calls this when the control's events are being torn down; the cookie field is not
        /// set to null after disconnecting.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                // Exceptions here are ignored so that control teardown always continues, including
                // when no connection was made in CreateSink.
                this.cookie.Disconnect();
            }
            catch (Exception)
            {
            }
        }

        public virtual string get_GetErrMessage()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("get_GetErrMessage", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Passes an error number of zero rather than the current ErrNumber property; read
            // ErrNumber and pass it explicitly to get that message.
            object[] parameters = new object[] { 0 };
            // The cast to string is a reference conversion, so a null message from the control
            // comes back as null, whereas the (bool) casts in the other reflection overloads would
            // throw on a null result.
            return (string) typeof(_SELNERA).GetMethod("get_GetErrMessage").Invoke(this.ocx, parameters);
        }

        public virtual string get_GetErrMessage(int err_Number)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("get_GetErrMessage", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.get_GetErrMessage(err_Number);
        }

        /// <summary>
        /// server_Port is an int here, like ServerPort, rather than the short ports of HostSetup
        /// and IPUp.
        /// </summary>
        public virtual string getClientAddr(short mCID, string server_Host, int server_Port)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("getClientAddr", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.getClientAddr(mCID, server_Host, server_Port);
        }

        public virtual string getMemoryData(short mCID, int nAddr, short nCount)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("getMemoryData", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // disMode defaults to zero here.
            object[] parameters = new object[] { mCID, nAddr, nCount, (short) 0 };
            // The (short) 0 matches the short disMode parameter; nAddr stays an int and nCount a
            // short as the caller gave them.
            return (string) typeof(_SELNERA).GetMethod("getMemoryData").Invoke(this.ocx, parameters);
        }

        public virtual string getMemoryData(short mCID, int nAddr, short nCount, short disMode)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("getMemoryData", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.getMemoryData(mCID, nAddr, nCount, disMode);
        }

        public virtual bool InitMachine(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InitMachine", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Defaults to MCUInitType.mInitValA. Other initialisation types need the two-argument
            // overload.
            return this.ocx.InitMachine(mCID, MCUInitType.mInitValA);
        }

        public virtual bool InitMachine(short mCID, MCUInitType initVal)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("InitMachine", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InitMachine(mCID, initVal);
        }

        /// <summary>
        /// GetOcx returns the underlying COM object, and the cast to _SELNERA asks it through COM
        /// interop for that interface; no other code in the class assigns ocx.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                // If the control does not expose _SELNERA, the cast throws and the exception is
                // swallowed. ocx then stays null, and every property and method below throws
                // InvalidActiveXStateException instead of reaching the control.
                this.ocx = (AlveRel._SELNERA) this.GetOcx();
            }
            catch (Exception)
            {
            }
        }

        public virtual string ValToHex(double v, short reLen)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("ValToHex", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // bRev defaults to true.
            return this.ocx.ValToHex(v, reLen, true);
        }

        /// <summary>
        /// v is a double and reLen a short; the conversion itself happens in the control, not in
        /// this wrapper.
        /// </summary>
        public virtual string ValToHex(double v, short reLen, bool bRev)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("ValToHex", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ValToHex(v, reLen, bRev);
        }

        /// <summary>
        /// Returns the control's bool without interpretation.
        /// </summary>
        public virtual bool MockKQ(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("MockKQ", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.MockKQ(mCID);
        }

        /// <summary>
        /// musicID is by reference, so the caller's variable may be changed by the control.
        /// </summary>
        public virtual bool MusicTest(short mCID, ref short musicID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("MusicTest", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.MusicTest(mCID, ref musicID);
        }

        public virtual string MCU_SN(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("MCU_SN", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The admin code is passed as an empty string.
            object[] parameters = new object[] { mCID, "" };
            // Only mCID and the empty admin code are boxed; a null string result passes through
            // the (string) cast without throwing.
            return (string) typeof(_SELNERA).GetMethod("MCU_SN").Invoke(this.ocx, parameters);
        }

        public virtual string MCU_SN(short mCID, string adminCode)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("MCU_SN", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.MCU_SN(mCID, adminCode);
        }

        /// <summary>
        /// openTime is a short forwarded unchanged; zero or negative values are not filtered here.
        /// </summary>
        public virtual bool OpenDoor(short mCID, short openTime)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("OpenDoor", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.OpenDoor(mCID, openTime);
        }

        public virtual bool OpenLineKQ(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("OpenLineKQ", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Uses a fixed cval of 6 when none is given.
            return this.ocx.OpenLineKQ(mCID, 6);
        }

        public virtual bool OpenLineKQ(short mCID, short cval)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("OpenLineKQ", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.OpenLineKQ(mCID, cval);
        }

        public virtual bool OutMode_TTS(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("OutMode_TTS", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Passes zero and bRead true. The output mode read back is discarded.
            object[] parameters = new object[] { mCID, (short) 0, true };
            return (bool) typeof(_SELNERA).GetMethod("OutMode_TTS").Invoke(this.ocx, parameters);
        }

        public virtual bool OutMode_TTS(short mCID, ref short newVal, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("OutMode_TTS", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.OutMode_TTS(mCID, ref newVal, bRead);
        }

        /// <summary>
        /// The string result is returned exactly as the control produces it.
        /// </summary>
        public virtual string ReadDiabolo(short mCID, short dNumber)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("ReadDiabolo", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ReadDiabolo(mCID, dNumber);
        }

        /// <summary>
        /// Returns the control's short directly; WriteOpenDoor below calls a different control
        /// member with the same argument types.
        /// </summary>
        public virtual short ReadOpenDoor(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("ReadOpenDoor", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ReadOpenDoor(mCID);
        }

        /// <summary>
        /// Takes only codeStr, with no mCID argument, and forwards it as it is.
        /// </summary>
        public virtual bool SendUserCode(string codeStr)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("SendUserCode", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SendUserCode(codeStr);
        }

        /// <summary>
        /// Returns the control's string result unchanged, null included.
        /// </summary>
        public virtual string TestKQJ(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("TestKQJ", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TestKQJ(mCID);
        }

        public virtual bool TextSend(short mCID, string sTxt, short row)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("TextSend", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // sound defaults to false, so text is sent without sound unless the four-argument
            // overload is used.
            object[] parameters = new object[] { mCID, sTxt, row, false };
            // row is boxed as the short it already is, and false fills the bool sound parameter,
            // so every value matches its parameter type.
            return (bool) typeof(_SELNERA).GetMethod("TextSend").Invoke(this.ocx, parameters);
        }

        public virtual bool TextSend(short mCID, string sTxt, short row, bool sound)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("TextSend", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TextSend(mCID, sTxt, row, sound);
        }

        public virtual bool TimeAdjust(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("TimeAdjust", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Passes zero and bRead true. The adjustment read back is discarded.
            object[] parameters = new object[] { mCID, (short) 0, true };
            return (bool) typeof(_SELNERA).GetMethod("TimeAdjust").Invoke(this.ocx, parameters);
        }

        public virtual bool TimeAdjust(short mCID, ref short newVal, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("TimeAdjust", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TimeAdjust(mCID, ref newVal, bRead);
        }

        /// <summary>
        /// kQJTime is typed object like newID in IDUp, so how it reaches the control depends on
        /// what the caller boxes, for example a DateTime or a string.
        /// </summary>
        public virtual bool TimeUp(short mCID, object kQJTime)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("TimeUp", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TimeUp(mCID, kQJTime);
        }

        public virtual bool VolumeAdjust(short mCID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("VolumeAdjust", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Passes zero and bRead true. The volume read back is discarded.
            object[] parameters = new object[] { mCID, (short) 0, true };
            return (bool) typeof(_SELNERA).GetMethod("VolumeAdjust").Invoke(this.ocx, parameters);
        }

        public virtual bool VolumeAdjust(short mCID, ref short newVal, bool bRead)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("VolumeAdjust", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.VolumeAdjust(mCID, ref newVal, bRead);
        }

        public virtual bool WriteDiabolo(short mCID, short dNumber, string dDTime, short dLTime, string dWeek)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("WriteDiabolo", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Defaults dOp to true and musicID to zero.
            return this.ocx.WriteDiabolo(mCID, dNumber, dDTime, dLTime, dWeek, true, 0);
        }

        /// <summary>
        /// This form lets the caller choose dOp and musicID instead of taking the fixed values.
        /// </summary>
        public virtual bool WriteDiabolo(short mCID, short dNumber, string dDTime, short dLTime, string dWeek, bool dOp, short musicID)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("WriteDiabolo", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.WriteDiabolo(mCID, dNumber, dDTime, dLTime, dWeek, dOp, musicID);
        }

        /// <summary>
        /// Same (short, short) signature as OpenDoor, but it calls a different member of the
        /// control.
        /// </summary>
        public virtual bool WriteOpenDoor(short mCID, short openTime)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("WriteOpenDoor", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.WriteOpenDoor(mCID, openTime);
        }

        /// <summary>
        /// Called by the event multicaster when the control fires the event. With no subscribers
        /// the event is dropped silently, and the sender is passed through unchanged.
        /// </summary>
        internal void RaiseOnInputEventRe(object sender, __SPKQJ3_InputEventReEvent e)
        {
            // If a handler throws, the exception propagates out of this method to the multicaster
            // that called it, and handlers later in the invocation list do not run.
            if (this.InputEventReEvent != null)
            {
                this.InputEventReEvent(sender, e);
            }
        }

        /// <summary>
        /// Raises ProgressEvent for the multicaster; it does nothing when no handler is attached.
        /// </summary>
        internal void RaiseOnProgressEvent(object sender, __SPKQJ3_ProgressEventEvent e)
        {
            // Handlers run in the order they were added, each receiving the same sender and event
            // object.
            if (this.ProgressEventEvent != null)
            {
                this.ProgressEventEvent(sender, e);
            }
        }

        /// <summary>
        /// Raises SendACKEvent for the multicaster; it does nothing when no handler is attached.
        /// </summary>
        internal void RaiseOnSendACKEvent(object sender, __SPKQJ3_SendACKEventEvent e)
        {
            // Same null check and call order as the other two Raise methods; e is passed on
            // untouched.
            if (this.SendACKEventEvent != null)
            {
                this.SendACKEventEvent(sender, e);
            }
        }
    }
}
