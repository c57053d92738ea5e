/*
 * Bridges COM connection-point events from a __bp_Projekt source to .NET delegates.
 * __bp_Projekt_EventProvider wraps the object it receives as an IConnectionPointContainer. On the
 * first subscription it looks up one connection point and starts an empty list of sinks. Each add_
 * call creates a new __bp_Projekt_SinkHelper, registers it with Advise, stores the returned cookie
 * and the handler in it, and appends it to the list; each remove_ call finds the first sink
 * holding an equal delegate for that event, unadvises it and drops it. When the last sink goes, or
 * on Dispose, the connection point is released, and the lazy setup starts over on the next add_,
 * with every change made under a monitor lock on the provider instance.
 */
namespace bp_Pro {
    /// <summary>
    /// COM-visible sink that receives event calls from the source through the __bp_Projekt
    /// interface it implements. FHidden marks the type as hidden in the type library, and
    /// ClassInterfaceType.None gives COM no class interface, so callers reach it only through
    /// __bp_Projekt. Each instance serves one subscription: the provider's add_ methods fill
    /// exactly one delegate field. All sinks share one connection point, so an event reaches a
    /// handler only on the sink created for that event and does nothing on the others.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __bp_Projekt_SinkHelper : bp_Pro.__bp_Projekt {
        
        /// <summary>
        /// Delegate slots, one per event of __bp_Projekt. The provider's add_ methods set exactly
        /// one slot per sink and leave the rest null, so the matching methods below do nothing.
        /// </summary>
        public bp_Pro.__bp_Projekt_oErrEventHandler m_oErrDelegate;
        
        public bp_Pro.__bp_Projekt_KeyPressEventHandler m_KeyPressDelegate;
        
        public bp_Pro.__bp_Projekt_MouseDownEventHandler m_MouseDownDelegate;
        
        public bp_Pro.__bp_Projekt_MouseMoveEventHandler m_MouseMoveDelegate;
        
        public bp_Pro.__bp_Projekt_MouseUpEventHandler m_MouseUpDelegate;
        
        public bp_Pro.__bp_Projekt_ChangeEventHandler m_ChangeDelegate;
        
        public bp_Pro.__bp_Projekt_ErrorLoadEventHandler m_ErrorLoadDelegate;
        
        public bp_Pro.__bp_Projekt_ErrorSaveEventHandler m_ErrorSaveDelegate;
        
        public bp_Pro.__bp_Projekt_ProjektNrUpdateEventHandler m_ProjektNrUpdateDelegate;
        
        public bp_Pro.__bp_Projekt_ElementRenamedEventHandler m_ElementRenamedDelegate;
        
        public bp_Pro.__bp_Projekt_ProjektSavedEventHandler m_ProjektSavedDelegate;
        
        public bp_Pro.__bp_Projekt_SumGliederungEventHandler m_SumGliederungDelegate;
        
        /// <summary>
        /// Cookie returned by IConnectionPoint.Advise for this sink. The provider passes it to
        /// Unadvise to cut just this sink's connection. It stays 0 only until the add_ method
        /// stores the real value right after Advise.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Forwards the event only if a handler was stored on this sink. Because error is passed by
        /// ref straight through, any value the handler assigns to it is what the COM caller sees
        /// after the call returns.
        /// </summary>
        public void oErr(ref object error) {
            if ((this.m_oErrDelegate != null)) {
                this.m_oErrDelegate(ref error);
            }
        }
        
        /// <summary>
        /// The key code travels by ref, so a handler that writes a new number into keyAscii hands
        /// that number back to the source once this method returns.
        /// </summary>
        public void KeyPress(ref short keyAscii) {
            if ((this.m_KeyPressDelegate != null)) {
                this.m_KeyPressDelegate(ref keyAscii);
            }
        }
        
        /// <summary>
        /// Button, shift state and coordinates are forwarded by ref without change. MouseMove and
        /// MouseUp below follow the same pattern, each with its own delegate field.
        /// </summary>
        public void MouseDown(ref short button, ref short shift, ref float x, ref float y) {
            if ((this.m_MouseDownDelegate != null)) {
                this.m_MouseDownDelegate(ref button, ref shift, ref x, ref y);
            }
        }
        
        public void MouseMove(ref short button, ref short shift, ref float x, ref float y) {
            if ((this.m_MouseMoveDelegate != null)) {
                this.m_MouseMoveDelegate(ref button, ref shift, ref x, ref y);
            }
        }
        
        public void MouseUp(ref short button, ref short shift, ref float x, ref float y) {
            if ((this.m_MouseUpDelegate != null)) {
                this.m_MouseUpDelegate(ref button, ref shift, ref x, ref y);
            }
        }
        
        /// <summary>
        /// Passes the int by ref to the Change handler. With no handler on this sink, the call
        /// returns and value is left as the source sent it.
        /// </summary>
        public void Change(ref int value) {
            if ((this.m_ChangeDelegate != null)) {
                this.m_ChangeDelegate(ref value);
            }
        }
        
        /// <summary>
        /// ErrorLoad and ErrorSave below both carry their error as an object by ref, the same shape
        /// as oErr. Each uses its own delegate field, so a handler subscribed to one of them never
        /// sees the other two.
        /// </summary>
        public void ErrorLoad(ref object error) {
            if ((this.m_ErrorLoadDelegate != null)) {
                this.m_ErrorLoadDelegate(ref error);
            }
        }
        
        public void ErrorSave(ref object error) {
            if ((this.m_ErrorSaveDelegate != null)) {
                this.m_ErrorSaveDelegate(ref error);
            }
        }
        
        /// <summary>
        /// Only event without parameters. Apart from the call itself, the null check is the whole
        /// body.
        /// </summary>
        public void ProjektNrUpdate() {
            if ((this.m_ProjektNrUpdateDelegate != null)) {
                this.m_ProjektNrUpdateDelegate();
            }
        }
        
        /// <summary>
        /// All three strings are forwarded by ref in the order they arrive, so the delegate
        /// receives them as element, oldName, newName.
        /// </summary>
        public void ElementRenamed(ref string element, ref string oldName, ref string newName) {
            if ((this.m_ElementRenamedDelegate != null)) {
                this.m_ElementRenamedDelegate(ref element, ref oldName, ref newName);
            }
        }
        
        /// <summary>
        /// Forwards all eight arguments by ref in the order received. Anything the handler assigns,
        /// including the four bool flags, is written back to the caller's storage.
        /// </summary>
        public void ProjektSaved(ref int number, ref string firstText, ref string secondText, ref bool firstFlag, ref bool secondFlag, ref bool thirdFlag, ref bool fourthFlag, ref string thirdText) {
            if ((this.m_ProjektSavedDelegate != null)) {
                this.m_ProjektSavedDelegate(ref number, ref firstText, ref secondText, ref firstFlag, ref secondFlag, ref thirdFlag, ref fourthFlag, ref thirdText);
            }
        }
        
        /// <summary>
        /// Forwards the outline string by ref, so a handler may replace the whole string the source
        /// gets back.
        /// </summary>
        public void SumGliederung(ref string outline) {
            if ((this.m_SumGliederungDelegate != null)) {
                this.m_SumGliederungDelegate(ref outline);
            }
        }
        
        /// <summary>
        /// Starts a sink with cookie 0 and every delegate slot empty, which are also the fields'
        /// default values. Being internal, it can only be created inside this assembly, as the
        /// provider's add_ methods do.
        /// </summary>
        internal __bp_Projekt_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_oErrDelegate = null;
            this.m_KeyPressDelegate = null;
            this.m_MouseDownDelegate = null;
            this.m_MouseMoveDelegate = null;
            this.m_MouseUpDelegate = null;
            this.m_ChangeDelegate = null;
            this.m_ErrorLoadDelegate = null;
            this.m_ErrorSaveDelegate = null;
            this.m_ProjektNrUpdateDelegate = null;
            this.m_ElementRenamedDelegate = null;
            this.m_ProjektSavedDelegate = null;
            this.m_SumGliederungDelegate = null;
        }
    }
    
    internal sealed partial class __bp_Projekt_EventProvider : bp_Pro.__bp_Projekt_Event, System.IDisposable {
        
        /// <summary>
        /// Source object seen through IConnectionPointContainer. It is set once by the constructor
        /// and only read afterwards. Init asks it for the connection point each time subscriptions
        /// start from nothing, and neither remove_ nor Dispose releases it.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Sinks currently advised, in subscription order. It is null before the first add_ and
        /// again after the last remove_ or Dispose. It is set and cleared together with
        /// m_ConnectionPoint, so code that finds m_ConnectionPoint non-null relies on this list
        /// being non-null as well.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Connection point for the event interface, shared by all events. Null means it was not
        /// yet looked up or was already released. The add_ methods test this field, not the list,
        /// to decide whether Init must run.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Lazy setup, run by an add_ method under the lock when no connection point is held. It
        /// asks the container for the connection point of the outgoing interface and starts a
        /// fresh, empty sink list.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pPoint = null;
            // Interface identifier of the outgoing event interface, built from its 16 bytes and
            // passed by ref as FindConnectionPoint requires.
            System.Guid tmp = new System.Guid(new byte[] { 111, 22, 85, 59, 4, 34, 172, 73, 136, 215, 134, 173, 166, 20, 139, 75 });
            // This FindConnectionPoint signature turns a failing HRESULT into an exception. In
            // that case m_ConnectionPoint stays null, the list is not replaced, and the add_ that
            // called Init fails before any Advise.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pPoint));
            // A new list is made here, so after a full release the next subscription starts from
            // an empty list.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes handler to oErr. Each call opens its own connection. For example, two
        /// add_oErr calls with the same handler create two sinks with two cookies; the handler then
        /// runs twice per event until remove_oErr has been called twice.
        /// </summary>
        public void add_oErr(bp_Pro.__bp_Projekt_oErrEventHandler handler) {
            // Monitor.Enter sets tookLock only once the lock is actually held, so the finally
            // block calls Exit only for a lock that was taken.
            bool tookLock = default(bool);
            try {
                // Locks on the provider instance itself. Every add_, remove_ and Dispose takes
                // this same lock, so list changes, cookie bookkeeping and the lazy setup never
                // interleave.
                System.Threading.Monitor.Enter(this, ref tookLock);
                // A null connection point means first use or a full release. Init then looks it up
                // again and replaces the list.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // A separate sink per subscription lets each one be unadvised later with its own
                // cookie.
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                // Registers the sink with the source, after which the source may call it. If an
                // event arrives before the handler is stored two lines down, the sink's null check
                // turns that call into a no-op. If Advise throws, the sink never enters the list
                // and the finally block still releases the lock.
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                // The cookie is kept on the sink itself because remove_ and Dispose read it from
                // the list entry when they call Unadvise.
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_oErrDelegate = handler;
                // Appended only after Advise succeeded, so each list entry carries the cookie of
                // an active connection.
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Removes one oErr subscription. It scans the sinks in subscription order and removes the
        /// first one whose oErr delegate equals handler by delegate equality, meaning the same
        /// method and target. A handler that was never added, a null handler, or a call when no
        /// list exists changes nothing and raises no error.
        /// </summary>
        public void remove_oErr(bp_Pro.__bp_Projekt_oErrEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                // The list is null before any add_ and after the last subscription has been
                // released, so in those states this guard makes remove_ a no-op.
                if ((this.m_aEventSinkHelpers != null)) {
                    // count is the list size before removal. The count == 1 test below checks this
                    // same value, so it means the matched sink was the only one left.
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        // Trace with two sinks, oErr handler A at index 0 and KeyPress handler B
                        // at index 1. remove_oErr(A) sees count 2, matches at index 0, unadvises
                        // that sink and keeps the connection point. A later remove_KeyPress(B)
                        // sees count 1 and releases everything.
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Sinks made for other events have a null oErr slot and are skipped,
                            // so only oErr subscriptions can match here.
                            if (((sinkHelper.m_oErrDelegate != null) 
                                        && (sinkHelper.m_oErrDelegate.Equals(handler) == true))) {
                                // The loop breaks right after this RemoveAt, so the entries
                                // shifted down by the removal are never visited with the old
                                // indices.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // Unadvise with the stored cookie detaches only this sink from the
                                // source; all other sinks stay connected.
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // When the removed sink was the last one, the connection point is
                                // released and both fields are cleared. This returns the provider
                                // to its state before Init, so the next add_ looks the connection
                                // point up again.
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                // Only the first match is removed per call, so each duplicate
                                // subscription of the same handler needs its own remove_.
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to KeyPress with the same steps as add_oErr. The only difference is that the
        /// handler lands in m_KeyPressDelegate, which is the field remove_KeyPress searches.
        /// </summary>
        public void add_KeyPress(bp_Pro.__bp_Projekt_KeyPressEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_KeyPressDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Same search as remove_oErr, but over m_KeyPressDelegate. A KeyPress sink has a null oErr
        /// slot, so remove_oErr can never detach it, and the reverse also holds.
        /// </summary>
        public void remove_KeyPress(bp_Pro.__bp_Projekt_KeyPressEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_KeyPressDelegate != null) 
                                        && (sinkHelper.m_KeyPressDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // count covers the whole list, not just KeyPress sinks. If an oErr
                                // or mouse subscription still exists, the connection point stays
                                // open.
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to MouseDown. Init runs only when no subscription of any event type is
        /// currently held, because all events share one connection point.
        /// </summary>
        public void add_MouseDown(bp_Pro.__bp_Projekt_MouseDownEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseDownDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Matching uses Delegate.Equals, so a new delegate built from the same method and target
        /// as the one added still removes it. A delegate wrapping a different method or target does
        /// not match.
        /// </summary>
        public void remove_MouseDown(bp_Pro.__bp_Projekt_MouseDownEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_MouseDownDelegate != null) 
                                        && (sinkHelper.m_MouseDownDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to MouseMove the same way. Each add_ costs one Advise, so N subscriptions of
        /// any kind mean N sinks, each called for every event the source fires.
        /// </summary>
        public void add_MouseMove(bp_Pro.__bp_Projekt_MouseMoveEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseMoveDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Removes at most one MouseMove subscription. When no sink holds an equal MouseMove
        /// delegate, the loop ends with index equal to count and nothing changes.
        /// </summary>
        public void remove_MouseMove(bp_Pro.__bp_Projekt_MouseMoveEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_MouseMoveDelegate != null) 
                                        && (sinkHelper.m_MouseMoveDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Same subscription steps for MouseUp; the handler is stored only after Advise has
        /// produced a cookie.
        /// </summary>
        public void add_MouseUp(bp_Pro.__bp_Projekt_MouseUpEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseUpDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Removes the first matching MouseUp sink. The bound count is read once before the loop,
        /// which holds because the method leaves the loop as soon as it removes an entry.
        /// </summary>
        public void remove_MouseUp(bp_Pro.__bp_Projekt_MouseUpEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_MouseUpDelegate != null) 
                                        && (sinkHelper.m_MouseUpDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to Change. The lock covers Init, Advise and the list append together, so two
        /// threads adding at the same time cannot both see a null connection point and both run
        /// Init.
        /// </summary>
        public void add_Change(bp_Pro.__bp_Projekt_ChangeEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ChangeDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Removes one Change subscription. Unadvise runs inside the lock, so a concurrent add_
        /// cannot append to the list while an entry is being taken out.
        /// </summary>
        public void remove_Change(bp_Pro.__bp_Projekt_ChangeEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_ChangeDelegate != null) 
                                        && (sinkHelper.m_ChangeDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Example: if a single Change subscription is the only entry,
                                // count is 1. After Unadvise, the connection point goes through
                                // ReleaseComObject and both fields become null.
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to ErrorLoad. This and add_ErrorSave follow the oErr pattern but fill
        /// separate slots, so one handler meant for both error events must be added to each.
        /// </summary>
        public void add_ErrorLoad(bp_Pro.__bp_Projekt_ErrorLoadEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ErrorLoadDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Only sinks whose ErrorLoad slot equals handler can match. The same handler, if also
        /// added for ErrorSave, stays subscribed there.
        /// </summary>
        public void remove_ErrorLoad(bp_Pro.__bp_Projekt_ErrorLoadEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_ErrorLoadDelegate != null) 
                                        && (sinkHelper.m_ErrorLoadDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to ErrorSave through the shared connection point, using its own sink and
        /// cookie.
        /// </summary>
        public void add_ErrorSave(bp_Pro.__bp_Projekt_ErrorSaveEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ErrorSaveDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// First-match removal over m_ErrorSaveDelegate. It releases the connection point only when
        /// this sink was the last entry of any kind.
        /// </summary>
        public void remove_ErrorSave(bp_Pro.__bp_Projekt_ErrorSaveEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_ErrorSaveDelegate != null) 
                                        && (sinkHelper.m_ErrorSaveDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to the parameterless ProjektNrUpdate event; the handler is stored on a fresh
        /// sink after Advise.
        /// </summary>
        public void add_ProjektNrUpdate(bp_Pro.__bp_Projekt_ProjektNrUpdateEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ProjektNrUpdateDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Same first-match removal for ProjektNrUpdate handlers. An absent list or an unknown
        /// handler leaves state unchanged.
        /// </summary>
        public void remove_ProjektNrUpdate(bp_Pro.__bp_Projekt_ProjektNrUpdateEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_ProjektNrUpdateDelegate != null) 
                                        && (sinkHelper.m_ProjektNrUpdateDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to ElementRenamed. The handler receives the three strings by ref through the
        /// sink's forwarding method.
        /// </summary>
        public void add_ElementRenamed(bp_Pro.__bp_Projekt_ElementRenamedEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ElementRenamedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Removes the first sink whose ElementRenamed delegate equals handler and unadvises it
        /// with that sink's cookie.
        /// </summary>
        public void remove_ElementRenamed(bp_Pro.__bp_Projekt_ElementRenamedEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_ElementRenamedDelegate != null) 
                                        && (sinkHelper.m_ElementRenamedDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to ProjektSaved, the event with eight ref arguments, using the same
        /// advise-then-store order.
        /// </summary>
        public void add_ProjektSaved(bp_Pro.__bp_Projekt_ProjektSavedEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ProjektSavedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Same search and release logic over m_ProjektSavedDelegate.
        /// </summary>
        public void remove_ProjektSaved(bp_Pro.__bp_Projekt_ProjektSavedEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_ProjektSavedDelegate != null) 
                                        && (sinkHelper.m_ProjektSavedDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Subscribes to SumGliederung, the last event slot on the sink.
        /// </summary>
        public void add_SumGliederung(bp_Pro.__bp_Projekt_SumGliederungEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                bp_Pro.__bp_Projekt_SinkHelper sinkHelper = new bp_Pro.__bp_Projekt_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_SumGliederungDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Removes one SumGliederung subscription. Like every remove_ above, it drops the shared
        /// connection point only if the list held just this one sink.
        /// </summary>
        public void remove_SumGliederung(bp_Pro.__bp_Projekt_SumGliederungEventHandler handler) {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                if ((this.m_aEventSinkHelpers != null)) {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        for (; (index < count); index = (index + 1)) {
                            bp_Pro.__bp_Projekt_SinkHelper sinkHelper = ((bp_Pro.__bp_Projekt_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_SumGliederungDelegate != null) 
                                        && (sinkHelper.m_SumGliederungDelegate.Equals(handler) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Only stores the container, so no COM call happens until the first add_. The cast throws
        /// InvalidCastException if the object does not implement IConnectionPointContainer.
        /// </summary>
        public __bp_Projekt_EventProvider(object connectionPointContainer) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(connectionPointContainer));
        }
        
        /// <summary>
        /// Detaches all remaining sinks at once and releases the connection point, under the same
        /// lock as add_ and remove_. A second call finds m_ConnectionPoint null and does nothing
        /// inside the lock. A later add_ would run Init again, since the container is kept.
        /// </summary>
        public void Dispose() {
            bool tookLock = default(bool);
            try {
                System.Threading.Monitor.Enter(this, ref tookLock);
                // The null test on the connection point also covers the list, because the two are
                // set and cleared together.
                if ((this.m_ConnectionPoint != null)) {
                    // Each sink is unadvised with its own cookie, whatever event it was made for.
                    // The list is dropped only after the loop, so iterating it does not modify it.
                    foreach (bp_Pro.__bp_Projekt_SinkHelper sinkHelper in this.m_aEventSinkHelpers) {
                        this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    // Releases the runtime wrapper's reference to the connection point. The field
                    // is nulled right after, so nothing later uses the released wrapper.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    this.m_aEventSinkHelpers = null;
                }
            }
            finally {
                if (tookLock) {
                    System.Threading.Monitor.Exit(this);
                }
            }
            // Runs after the lock is released, and also when nothing was connected.
            System.GC.SuppressFinalize(this);
        }
    }
}
