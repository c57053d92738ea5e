/*
 * Bridges three COM outgoing event interfaces to .NET delegates using connection points. For each
 * interface, a sink helper implements the COM callback and forwards it to one stored delegate. An
 * event provider is built from the source object's IConnectionPointContainer. It creates one
 * helper per subscribed handler, advises that helper on the connection point and keeps it with its
 * cookie in a list. The connection point is looked up on the first add and released when the last
 * helper is removed or on Dispose; a later add looks it up again. Add, remove and dispose are
 * serialised by locking on the provider instance.
 */
namespace bp_Runtime
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    /// <summary>
    /// Hidden from type-library consumers and given no class interface, so COM sees the helper only
    /// as the __bp_LS sink it implements.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __bp_LS_SinkHelper : __bp_LS
    {
        /// <summary>
        /// The delegate stays null until the provider assigns it after Advise has returned a
        /// cookie, and m_dwCookie is 0 until then; the cookie is what the provider later passes to
        /// Unadvise.
        /// </summary>
        public __bp_LS_ErrorEventEventHandler m_ErrorEventDelegate;
        public int m_dwCookie;

        public void ErrorEvent()
        {
            // The null check covers a callback that arrives between Advise and the delegate
            // assignment in add_ErrorEvent, when the sink is already connected but has no handler
            // yet.
            if (m_ErrorEventDelegate != null)
            {
                m_ErrorEventDelegate();
            }
        }

        internal __bp_LS_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ErrorEventDelegate = null;
        }
    }

    internal sealed partial class __bp_LS_EventProvider : __bp_LS_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor; Init queries it each time a connection point is needed.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per successful add, in subscription order; it is null before the
        /// first add and again after the last remove or Dispose.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means no subscription is active; add_ErrorEvent uses that to decide whether Init
        /// must run.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint point = null;
            // Interface ID of the outgoing event interface whose connection point is requested.
            Guid riid = new Guid(0xcf22d220, 0x534e, 0x407d, 0xbd, 0x6f, 0x45, 0xa6, 0x38, 0x92, 0x17, 0x6f);
            // If the container does not offer that connection point, the failure HRESULT surfaces
            // as an exception, so neither field below is set, and the caller's finally block still
            // releases the lock.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out point);
            this.m_ConnectionPoint = point;
            // A fresh list is made on every Init, so helpers from an earlier connection never
            // carry over.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_ErrorEvent(__bp_LS_ErrorEventEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                __bp_LS_SinkHelper helper;
                int cookie;
                // Locking on the provider serialises add, remove and Dispose; lockTaken lets the
                // finally block exit the monitor only if it was entered.
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                helper = new __bp_LS_SinkHelper();
                cookie = 0;
                // Advise connects the sink before the handler is stored; if it throws, the helper
                // is never added and no cookie is kept. Adding the same handler twice creates two
                // helpers with two cookies, so that handler then runs twice per event.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ErrorEventDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        public void remove_ErrorEvent(__bp_LS_ErrorEventEventHandler handler)
        {
            int count;
            int index;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    // count is taken before any removal and serves both as the loop bound and to
                    // tell whether this was the last subscription.
                    count = this.m_aEventSinkHelpers.Count;
                    index = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            __bp_LS_SinkHelper helper = (__bp_LS_SinkHelper) this.m_aEventSinkHelpers[index];
                            // Only the first helper whose delegate equals the handler is removed,
                            // so a handler added twice needs two removes; a handler that was never
                            // added leaves everything unchanged.
                            if ((helper.m_ErrorEventDelegate != null) && helper.m_ErrorEventDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // count is the size before RemoveAt, so count <= 1 means the list
                                // is now empty. With one subscription, index 0 matches and count
                                // is 1, so the connection point is released, both fields are
                                // cleared and the next add runs Init again. With three
                                // subscriptions and a match at index 2, the connection point is
                                // kept.
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index++;
                            if (index >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// The container is cast here, so a non-null object that does not implement
        /// IConnectionPointContainer fails at construction rather than on the first add.
        /// </summary>
        public __bp_LS_EventProvider(object pContainer)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) pContainer;
        }

        public void Dispose()
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                // Nothing is connected when no add has happened or the last handler was removed,
                // so Dispose then goes straight on to finalization.
                if (this.m_ConnectionPoint != null)
                {
                    // Every remaining subscription is unadvised by its cookie before the
                    // connection point itself is released.
                    foreach (__bp_LS_SinkHelper helper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    this.m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
            // C# does not allow a direct call to Finalize, so it is reached through reflection,
            // outside the lock. SuppressFinalize then keeps the garbage collector from running it
            // a second time.
            this.GetType().GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }

    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __bp_Post_SinkHelper : __bp_Post
    {
        public __bp_Post_PostReceiveEventHandler m_PostReceiveDelegate;
        public int m_dwCookie;

        /// <summary>
        /// All fourteen parameters are forwarded by reference, so any value the handler writes,
        /// such as a changed Add2MessageQueue_in flag, can flow back to the caller. With no handler
        /// assigned, the call returns and leaves them untouched.
        /// </summary>
        public void PostReceive(ref enumPOST_SenderType SenderType_in, ref string SenderKey_in, ref int SenderNr_in, ref enumPOST_ReceiverType ReceiverType_in, ref string Receiver_in, ref int ReceiverNr_in, ref enumPOST_MessageType MessageType_in, ref int MessageID_in, ref bool bAcknowledgeRequested_in, ref string MsgBezeichner_in, ref string MsgString_in, ref object MsgData_in, ref enumCLIP_StorageArea MsgDataStorgerArea_in, ref bool Add2MessageQueue_in)
        {
            if (m_PostReceiveDelegate != null)
            {
                this.m_PostReceiveDelegate(ref SenderType_in, ref SenderKey_in, ref SenderNr_in, ref ReceiverType_in, ref Receiver_in, ref ReceiverNr_in, ref MessageType_in, ref MessageID_in, ref bAcknowledgeRequested_in, ref MsgBezeichner_in, ref MsgString_in, ref MsgData_in, ref MsgDataStorgerArea_in, ref Add2MessageQueue_in);
            }
        }

        internal __bp_Post_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_PostReceiveDelegate = null;
        }
    }

    internal sealed partial class __bp_Post_EventProvider : __bp_Post_Event, IDisposable
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint point = null;
            // Requests the connection point for the post event interface; apart from this IID,
            // Init and the subscription logic match the error-event provider above.
            Guid riid = new Guid(0xe5df6c09, 0xb010, 0x453f, 130, 160, 0x57, 0x6c, 0xe1, 0xbd, 0x2f, 0x73);
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out point);
            this.m_ConnectionPoint = point;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_PostReceive(__bp_Post_PostReceiveEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                __bp_Post_SinkHelper helper;
                int cookie;
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                helper = new __bp_Post_SinkHelper();
                cookie = 0;
                // Each add makes its own helper and cookie, so a handler fires once for every time
                // it was subscribed.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_PostReceiveDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        public void remove_PostReceive(__bp_Post_PostReceiveEventHandler handler)
        {
            int count;
            int index;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    index = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            __bp_Post_SinkHelper helper = (__bp_Post_SinkHelper) this.m_aEventSinkHelpers[index];
                            // Delegate equality decides the match, so removal needs a delegate
                            // with the same target and method as the one that was added.
                            if ((helper.m_PostReceiveDelegate != null) && helper.m_PostReceiveDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index++;
                            if (index >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        public __bp_Post_EventProvider(object pContainer)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) pContainer;
        }

        public void Dispose()
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint != null)
                {
                    foreach (__bp_Post_SinkHelper helper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    // After Dispose the provider is not locked out: a later add finds
                    // m_ConnectionPoint null and runs Init again.
                    this.m_ConnectionPoint = null;
                    this.m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
            this.GetType().GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Sink for the __bp_Meter interface; its Abbruch callback takes no arguments and is forwarded
    /// to the stored delegate only when one is set.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __bp_Meter_SinkHelper : __bp_Meter
    {
        public __bp_Meter_AbbruchEventHandler m_AbbruchDelegate;
        public int m_dwCookie;

        public void Abbruch()
        {
            if (m_AbbruchDelegate != null)
            {
                this.m_AbbruchDelegate();
            }
        }

        internal __bp_Meter_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_AbbruchDelegate = null;
        }
    }

    internal sealed partial class __bp_Meter_EventProvider : __bp_Meter_Event, IDisposable
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint point = null;
            // Only this IID distinguishes the meter provider's Init from the other two.
            Guid riid = new Guid(0xa8eeb6f1, 0x0dd3, 0x4bf5, 0x81, 0x4b, 0x7b, 0x5d, 0x18, 0x39, 0xdb, 0x6);
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out point);
            this.m_ConnectionPoint = point;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_Abbruch(__bp_Meter_AbbruchEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                __bp_Meter_SinkHelper helper;
                int cookie;
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                helper = new __bp_Meter_SinkHelper();
                cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_AbbruchDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        public void remove_Abbruch(__bp_Meter_AbbruchEventHandler handler)
        {
            int count;
            int index;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    index = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            __bp_Meter_SinkHelper helper = (__bp_Meter_SinkHelper) this.m_aEventSinkHelpers[index];
                            // A helper added with a null handler can never be matched here, so it
                            // stays connected until Dispose.
                            if ((helper.m_AbbruchDelegate != null) && helper.m_AbbruchDelegate.Equals(handler))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index++;
                            if (index >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        public __bp_Meter_EventProvider(object pContainer)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) pContainer;
        }

        public void Dispose()
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint != null)
                {
                    foreach (__bp_Meter_SinkHelper helper in this.m_aEventSinkHelpers)
                    {
                        // If Unadvise throws, the loop stops before the connection point is
                        // released, the fields stay set, and the reflective Finalize call below is
                        // not reached.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    this.m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
            this.GetType().GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
