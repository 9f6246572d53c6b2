/*
 * Declares how the SELNERA COM control is seen from managed code: its events, the coclass
 * interface, and the properties, methods and events of SELNERAClass, which have no managed bodies.
 * Event handlers added through __SELNERA_Event go to the event provider, whose add and remove
 * methods manage sink helpers on a connection point. Finalize tears those sinks down, so it must
 * run after any advise for the sinks to be released.
 */
namespace AlveRel
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// The events of __SELNERA as COM interop declares them: adding a handler goes through
    /// __SELNERA_EventProvider, which advises a sink on the control's connection point.
    /// </summary>
    [ComEventInterface(typeof(__SELNERA), typeof(__SELNERA_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface __SELNERA_Event
    {
        event __SELNERA_InputEventReEventHandler InputEventRe;

        event __SELNERA_ProgressEventEventHandler ProgressEvent;

        event __SELNERA_SendACKEventEventHandler SendACKEvent;
    }

    /// <summary>
    /// The coclass interface: `new SELNERA()` creates its CoClass. The registered class
    /// (SELNERAClass) cannot be activated without COM, so the CoClass is the control stand-in
    /// of stubs/SELNERA.
    /// </summary>
    [ComImport]
    [Guid("0E8AF685-D108-49C3-BB21-741D063C14B2")]
    [CoClass(typeof(SELNERAControl))]
    public interface SELNERA : _SELNERA, __SELNERA_Event
    {
    }

    internal sealed partial class __SELNERA_EventProvider
    {
        /// <summary>
        /// Implemented explicitly, so these events can only be reached through a __SELNERA_Event
        /// reference, and each add or remove is forwarded to the provider's own method of the same
        /// event.
        /// </summary>
        event __SELNERA_InputEventReEventHandler __SELNERA_Event.InputEventRe
        {
            add { this.add_InputEventRe(value); }
            remove { this.remove_InputEventRe(value); }
        }

        event __SELNERA_ProgressEventEventHandler __SELNERA_Event.ProgressEvent
        {
            add { this.add_ProgressEvent(value); }
            remove { this.remove_ProgressEvent(value); }
        }

        event __SELNERA_SendACKEventEventHandler __SELNERA_Event.SendACKEvent
        {
            add { this.add_SendACKEvent(value); }
            remove { this.remove_SendACKEvent(value); }
        }

#pragma warning disable 465
        /// <summary>
        /// Unadvises every sink and releases the connection point, as Dispose asks.
        /// </summary>
        private void Finalize()
#pragma warning restore 465
        {
            // Because the lock is on the instance, other code that locks this provider cannot run
            // during the teardown.
            lock (this)
            {
                // The connection point is set to null at the end of this method, so a second call
                // returns here without touching the sink list, which is also null by then.
                if (this.m_ConnectionPoint == null)
                {
                    return;
                }
                foreach (__SELNERA_SinkHelper helper in this.m_aEventSinkHelpers)
                {
                    // Each helper keeps the cookie from its own advise, and passing that cookie to
                    // Unadvise disconnects only that sink.
                    this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                }
                // Marshal.ReleaseComObject throws for an object that is not a COM wrapper, so it
                // is only called after this check.
                if (Marshal.IsComObject(this.m_ConnectionPoint))
                {
                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                }
                // Clearing both fields makes later calls take the early return above.
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
            }
        }
    }

    public partial class SELNERAClass
    {
        [DispId(0x400300d6)]
        public virtual extern int InputDelay { get; set; }

        [DispId(0x400300d7)]
        public virtual extern bool CancelWork { get; set; }

        [DispId(0x400300d8)]
        public virtual extern string ServerHost { get; set; }

        [DispId(0x400300d9)]
        public virtual extern int ServerPort { get; set; }

        [DispId(0x400300da)]
        public virtual extern int ErrNumber { get; set; }

        [DispId(0x400300db)]
        public virtual extern int SendDaId { get; set; }

        [DispId(0x680300e2)]
        public virtual extern bool Help { get; set; }

        [DispId(0x680300e0)]
        public virtual extern short CardLength { get; set; }

        /// <summary>
        /// There is only a getter, so managed code can read this value but not set it.
        /// </summary>
        [DispId(0x680300df)]
        public virtual extern bool PassOK { get; }

        [DispId(0x680300de)]
        public virtual extern LanguageType Language { get; set; }

        [DispId(0x680300dd)]
        public virtual extern ConnectType ConnectMode { get; set; }

        [DispId(0x680300dc)]
        public virtual extern string ConnectPwd { get; set; }

        [DispId(0x680300db)]
        public virtual extern string RemoteHost { get; set; }

        [DispId(0x680300da)]
        public virtual extern int RemotePort { get; set; }

        [DispId(0x680300d9)]
        public virtual extern bool PortOpen { get; set; }

        [DispId(0x680300d8)]
        public virtual extern short CommPort { get; set; }

        [DispId(0x680300d7)]
        public virtual extern string CommSettings { get; set; }

        [DispId(0x680300d6)]
        public virtual extern bool OnlineKQ { get; set; }

        /// <summary>
        /// The COM property takes an argument, so its getter is exposed as a method that takes the
        /// error number.
        /// </summary>
        public virtual extern string get_GetErrMessage(int Err_Number);

        /// <summary>
        /// The array is passed by reference, so the caller must pass a variable, and the COM side
        /// can replace it with a different array.
        /// </summary>
        public virtual extern void InputByte(ref Array bytes);

        /// <summary>
        /// Like the other events, this has no managed body, and handlers reach the COM source
        /// interface through the event provider.
        /// </summary>
        public virtual extern event __SELNERA_InputEventReEventHandler InputEventRe;

        public virtual extern event __SELNERA_ProgressEventEventHandler ProgressEvent;

        public virtual extern event __SELNERA_SendACKEventEventHandler SendACKEvent;
    }
}
