/*
 * Bridges COM connection-point events to .NET delegates. The provider casts its container to
 * IConnectionPointContainer, and the first add_ call looks up the connection point for the
 * __SELNERA interface. Each add_ call then creates its own __SELNERA_SinkHelper, advises it, and
 * keeps it in a list with its cookie. The source calls every advised helper, and each helper
 * forwards only to the one delegate it was given. The remove_ methods unadvise the matching helper
 * and, once the list is empty, release the connection point so a later add_ starts over.
 */
namespace AlveRel
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// The Guid attribute fixes the identity this enum carries when it is exposed to COM; the
    /// members have explicit values 0 to 3.
    /// </summary>
    [Guid("92F2650D-7585-4AFB-8993-C174F00AF28B")]
    public enum ConnectType
    {
        cn_comm = 0,
        cn_tcip = 1,
        cn_ipserver = 2,
        cn_iptransfer = 3
    }

    /// <summary>
    /// FHidden hides the type in the type library, and ClassInterfaceType.None means COM reaches
    /// the helper only through the __SELNERA interface it implements.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __SELNERA_SinkHelper : __SELNERA
    {
        /// <summary>
        /// Each add_ method sets exactly one of these three delegate fields on the helper it
        /// creates. The other two stay null from the constructor, so calls for those events do
        /// nothing on that helper.
        /// </summary>
        public __SELNERA_InputEventReEventHandler m_InputEventReDelegate;
        public __SELNERA_ProgressEventEventHandler m_ProgressEventDelegate;
        public __SELNERA_SendACKEventEventHandler m_SendACKEventDelegate;
        /// <summary>
        /// Cookie returned by Advise. The remove_ methods pass it to Unadvise to disconnect this
        /// particular helper.
        /// </summary>
        public int m_dwCookie;

        internal __SELNERA_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_InputEventReDelegate = null;
            this.m_ProgressEventDelegate = null;
            this.m_SendACKEventDelegate = null;
        }

        /// <summary>
        /// Respond and sTxt are passed by reference, so values set by the handler are returned to
        /// the COM caller.
        /// </summary>
        public void InputEventRe(string StrNote, ref short Respond, ref string sTxt)
        {
            // With no handler, Respond and sTxt go back to the COM caller with the values it
            // passed in.
            if (this.m_InputEventReDelegate != null)
            {
                this.m_InputEventReDelegate(StrNote, ref Respond, ref sTxt);
            }
        }

        public void ProgressEvent(string StrNote, int nCount, int AllCount)
        {
            if (this.m_ProgressEventDelegate != null)
            {
                this.m_ProgressEventDelegate(StrNote, nCount, AllCount);
            }
        }

        public void SendACKEvent(int Send_Id, int ErrId)
        {
            if (this.m_SendACKEventDelegate != null)
            {
                this.m_SendACKEventDelegate(Send_Id, ErrId);
            }
        }
    }

    internal sealed partial class __SELNERA_EventProvider : __SELNERA_Event, IDisposable
    {
        /// <summary>
        /// Holds the advised helpers in the order they were added. It is null before the first add_
        /// and again after the last remove_; the remove_ methods treat null as nothing to remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;
        private IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// The cast throws InvalidCastException here if container does not implement
        /// IConnectionPointContainer. The connection point itself is not looked up until the first
        /// add_.
        /// </summary>
        public __SELNERA_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        public void add_InputEventRe(__SELNERA_InputEventReEventHandler handler)
        {
            // Locking on the provider serializes adds and removes, so Init runs once and the list
            // and connection point change together.
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __SELNERA_SinkHelper helper = new __SELNERA_SinkHelper();
                // Every handler gets its own connection. Adding the same handler twice makes two
                // helpers, and the source then calls that handler twice per event.
                this.m_ConnectionPoint.Advise(helper, out int cookie);
                helper.m_dwCookie = cookie;
                helper.m_InputEventReDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        public void add_ProgressEvent(__SELNERA_ProgressEventEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __SELNERA_SinkHelper helper = new __SELNERA_SinkHelper();
                this.m_ConnectionPoint.Advise(helper, out int cookie);
                helper.m_dwCookie = cookie;
                helper.m_ProgressEventDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        public void add_SendACKEvent(__SELNERA_SendACKEventEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __SELNERA_SinkHelper helper = new __SELNERA_SinkHelper();
                this.m_ConnectionPoint.Advise(helper, out int cookie);
                helper.m_dwCookie = cookie;
                helper.m_SendACKEventDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        public void Dispose()
        {
            this.Finalize();
            // Stops the runtime from running this object's finalizer later, after the cleanup call
            // above.
            GC.SuppressFinalize(this);
        }

        private void Init()
        {
            // The GUID from __SELNERA's Guid attribute is the IID of the event interface whose
            // connection point is requested.
            Guid iid = typeof(__SELNERA).GUID;
            this.m_ConnectionPointContainer.FindConnectionPoint(ref iid, out this.m_ConnectionPoint);
            // The list is created together with the connection point, so the two are null or
            // non-null together.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public void remove_InputEventRe(__SELNERA_InputEventReEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    // With helpers [A, B] for handlers h1 and h2, removing h2 reads count 2 and
                    // finds it at index 1. It unadvises B and breaks, leaving [A] and the
                    // connection point still open.
                    if (0 < count)
                    {
                        do
                        {
                            __SELNERA_SinkHelper helper = (__SELNERA_SinkHelper) this.m_aEventSinkHelpers[index];
                            // Delegate Equals compares target and method. Only the first matching
                            // helper is removed, so a handler added twice needs two remove_ calls.
                            if ((helper.m_InputEventReDelegate != null) && helper.m_InputEventReDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // The helper is already out of the list, and its stored cookie
                                // identifies which advise to undo.
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Count was read before RemoveAt, so count <= 1 means the list is
                                // now empty. Releasing the connection point (when it is a COM
                                // object) and nulling both fields lets the next add_ call run Init
                                // again.
                                if (count <= 1)
                                {
                                    if (Marshal.IsComObject(this.m_ConnectionPoint))
                                    {
                                        Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    }
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    return;
                                }
                                // Stops at the first match; the loop bound count is stale after
                                // RemoveAt, so the loop must not continue.
                                break;
                            }
                            index++;
                        }
                        while (index < count);
                    }
                }
            }
        }

        /// <summary>
        /// Same search and teardown as remove_InputEventRe, matching on the ProgressEvent delegate
        /// instead.
        /// </summary>
        public void remove_ProgressEvent(__SELNERA_ProgressEventEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            __SELNERA_SinkHelper helper = (__SELNERA_SinkHelper) this.m_aEventSinkHelpers[index];
                            if ((helper.m_ProgressEventDelegate != null) && helper.m_ProgressEventDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Here too count was read before RemoveAt, so this branch runs
                                // when the removed helper was the last one.
                                if (count <= 1)
                                {
                                    if (Marshal.IsComObject(this.m_ConnectionPoint))
                                    {
                                        Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    }
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    return;
                                }
                                break;
                            }
                            index++;
                        }
                        while (index < count);
                    }
                }
            }
        }

        /// <summary>
        /// Same search and teardown as remove_InputEventRe, matching on the SendACKEvent delegate
        /// instead.
        /// </summary>
        public void remove_SendACKEvent(__SELNERA_SendACKEventEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            __SELNERA_SinkHelper helper = (__SELNERA_SinkHelper) this.m_aEventSinkHelpers[index];
                            if ((helper.m_SendACKEventDelegate != null) && helper.m_SendACKEventDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // If a handler is not found, the loop ends without changes and the
                                // connection point stays open for the remaining helpers.
                                if (count <= 1)
                                {
                                    if (Marshal.IsComObject(this.m_ConnectionPoint))
                                    {
                                        Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    }
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    return;
                                }
                                break;
                            }
                            index++;
                        }
                        while (index < count);
                    }
                }
            }
        }
    }
}
