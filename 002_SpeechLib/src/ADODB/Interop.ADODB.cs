/*
 * Connects COM event callbacks from the ADODB library to .NET delegates. Each sink helper
 * implements a COM source interface and passes every incoming callback to the one delegate field
 * it holds, if that field is set. RecordsetEvents_EventProvider registers and unregisters those
 * sinks. On the first add it looks up the connection point through the container passed to its
 * constructor. Each add_ method then creates a new sink, calls Advise, stores the returned cookie
 * and keeps the sink in a list. Each remove_ method calls Unadvise on the first sink whose
 * delegate matches and releases the connection point once the list is empty, with every add and
 * remove holding a lock on the provider.
 */
namespace ADODB {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;
    
    
    /// <summary>
    /// Receives recordset callbacks from the COM source and passes each one to its matching
    /// delegate field. FHidden hides the type in the type library, and ClassInterfaceType.None
    /// means COM sees only the implemented RecordsetEvents interface, not a generated class
    /// interface. One instance is created per subscribed handler, so normally just one of the
    /// delegate fields below is non-null.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class RecordsetEvents_SinkHelper : RecordsetEvents {
        
        /// <summary>
        /// Set by add_WillChangeField on the sink it creates, and compared with Equals by
        /// remove_WillChangeField to find the sink to unadvise.
        /// </summary>
        public RecordsetEvents_WillChangeFieldEventHandler m_WillChangeFieldDelegate;
        
        public RecordsetEvents_FieldChangeCompleteEventHandler m_FieldChangeCompleteDelegate;
        
        public RecordsetEvents_WillChangeRecordEventHandler m_WillChangeRecordDelegate;
        
        public RecordsetEvents_RecordChangeCompleteEventHandler m_RecordChangeCompleteDelegate;
        
        public RecordsetEvents_WillChangeRecordsetEventHandler m_WillChangeRecordsetDelegate;
        
        public RecordsetEvents_RecordsetChangeCompleteEventHandler m_RecordsetChangeCompleteDelegate;
        
        public RecordsetEvents_WillMoveEventHandler m_WillMoveDelegate;
        
        public RecordsetEvents_MoveCompleteEventHandler m_MoveCompleteDelegate;
        
        public RecordsetEvents_EndOfRecordsetEventHandler m_EndOfRecordsetDelegate;
        
        public RecordsetEvents_FetchProgressEventHandler m_FetchProgressDelegate;
        
        public RecordsetEvents_FetchCompleteEventHandler m_FetchCompleteDelegate;
        
        /// <summary>
        /// Registration token returned by IConnectionPoint.Advise for this sink; the remove_
        /// methods pass it to Unadvise, so it must stay unchanged while the sink is registered.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// The status argument is ref all the way through, so a value the handler writes to param2
        /// reaches the COM caller when this method returns.
        /// </summary>
        public void WillChangeField(int param0, object param1, ref EventStatusEnum param2, Recordset param3) {
            // A sink built for another event leaves this field null, so the callback is ignored
            // here and handled by whichever sink holds a WillChangeField delegate.
            if ((this.m_WillChangeFieldDelegate != null)) {
                this.m_WillChangeFieldDelegate(param0, param1, ref param2, param3);
            }
            else {
            }
        }
        
        /// <summary>
        /// Passes the four value arguments through unchanged; only param3, the status, is by
        /// reference and can be changed by the handler.
        /// </summary>
        public void FieldChangeComplete(int param0, object param1, Error param2, ref EventStatusEnum param3, Recordset param4) {
            if ((this.m_FieldChangeCompleteDelegate != null)) {
                this.m_FieldChangeCompleteDelegate(param0, param1, param2, ref param3, param4);
            }
            else {
            }
        }
        
        /// <summary>
        /// Same forwarding as WillChangeField, with an EventReasonEnum in place of the int first
        /// argument.
        /// </summary>
        public void WillChangeRecord(EventReasonEnum param0, int param1, ref EventStatusEnum param2, Recordset param3) {
            if ((this.m_WillChangeRecordDelegate != null)) {
                this.m_WillChangeRecordDelegate(param0, param1, ref param2, param3);
            }
            else {
            }
        }
        
        /// <summary>
        /// Completion counterpart of WillChangeRecord, carrying an extra Error argument; status
        /// param3 is passed by ref to the handler.
        /// </summary>
        public void RecordChangeComplete(EventReasonEnum param0, int param1, Error param2, ref EventStatusEnum param3, Recordset param4) {
            if ((this.m_RecordChangeCompleteDelegate != null)) {
                this.m_RecordChangeCompleteDelegate(param0, param1, param2, ref param3, param4);
            }
            else {
            }
        }
        
        /// <summary>
        /// Takes no int argument, only the reason, the by-ref status and the recordset.
        /// </summary>
        public void WillChangeRecordset(EventReasonEnum param0, ref EventStatusEnum param1, Recordset param2) {
            if ((this.m_WillChangeRecordsetDelegate != null)) {
                this.m_WillChangeRecordsetDelegate(param0, ref param1, param2);
            }
            else {
            }
        }
        
        /// <summary>
        /// Forwards the reason, the Error and the recordset as values; the handler can change only
        /// the ref status param2.
        /// </summary>
        public void RecordsetChangeComplete(EventReasonEnum param0, Error param1, ref EventStatusEnum param2, Recordset param3) {
            if ((this.m_RecordsetChangeCompleteDelegate != null)) {
                this.m_RecordsetChangeCompleteDelegate(param0, param1, ref param2, param3);
            }
            else {
            }
        }
        
        /// <summary>
        /// Same three-argument shape as WillChangeRecordset, routed to the WillMove delegate.
        /// </summary>
        public void WillMove(EventReasonEnum param0, ref EventStatusEnum param1, Recordset param2) {
            if ((this.m_WillMoveDelegate != null)) {
                this.m_WillMoveDelegate(param0, ref param1, param2);
            }
            else {
            }
        }
        
        /// <summary>
        /// Mirrors RecordsetChangeComplete's argument layout, routed to the MoveComplete delegate.
        /// </summary>
        public void MoveComplete(EventReasonEnum param0, Error param1, ref EventStatusEnum param2, Recordset param3) {
            if ((this.m_MoveCompleteDelegate != null)) {
                this.m_MoveCompleteDelegate(param0, param1, ref param2, param3);
            }
            else {
            }
        }
        
        /// <summary>
        /// Both param0 and param1 are ref, so the handler can change the bool and the status, and
        /// both values go back to the COM caller.
        /// </summary>
        public void EndOfRecordset(ref bool param0, ref EventStatusEnum param1, Recordset param2) {
            if ((this.m_EndOfRecordsetDelegate != null)) {
                this.m_EndOfRecordsetDelegate(ref param0, ref param1, param2);
            }
            else {
            }
        }
        
        /// <summary>
        /// The two int arguments are passed by value; only the status is by reference.
        /// </summary>
        public void FetchProgress(int param0, int param1, ref EventStatusEnum param2, Recordset param3) {
            if ((this.m_FetchProgressDelegate != null)) {
                this.m_FetchProgressDelegate(param0, param1, ref param2, param3);
            }
            else {
            }
        }
        
        /// <summary>
        /// Has the smallest argument list of the recordset callbacks: the Error, the ref status and
        /// the recordset.
        /// </summary>
        public void FetchComplete(Error param0, ref EventStatusEnum param1, Recordset param2) {
            if ((this.m_FetchCompleteDelegate != null)) {
                this.m_FetchCompleteDelegate(param0, ref param1, param2);
            }
            else {
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly can create sinks. The explicit assignments give
        /// the same zero and null values as field defaults, so a new sink ignores every callback
        /// until a provider fills one delegate field.
        /// </summary>
        internal RecordsetEvents_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_WillChangeFieldDelegate = null;
            this.m_FieldChangeCompleteDelegate = null;
            this.m_WillChangeRecordDelegate = null;
            this.m_RecordChangeCompleteDelegate = null;
            this.m_WillChangeRecordsetDelegate = null;
            this.m_RecordsetChangeCompleteDelegate = null;
            this.m_WillMoveDelegate = null;
            this.m_MoveCompleteDelegate = null;
            this.m_EndOfRecordsetDelegate = null;
            this.m_FetchProgressDelegate = null;
            this.m_FetchCompleteDelegate = null;
        }
    }
    
    internal sealed partial class RecordsetEvents_EventProvider : RecordsetEvents_Event, IDisposable {
        
        /// <summary>
        /// Set from the constructor argument; Init uses it to find the connection point, and it is
        /// never cleared, so Init can be repeated after a full teardown.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Sinks registered so far across all recordset events, not per event. It is null before
        /// the first add and again after the last remove; remove_ methods check it for null to tell
        /// the two states apart.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Lazily set connection point. A null value is what tells add_ methods to run Init, and it
        /// is nulled together with the sink list when the last sink is removed.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point for the interface identified by the Guid, then starts an
        /// empty sink list. Callers run it under the provider lock and only while m_ConnectionPoint
        /// is null, so a second call does not discard tracked sinks.
        /// </summary>
        private void Init() {
            IConnectionPoint pCP;
            Guid tmp = new Guid("00000266-0000-0010-8000-00AA006D2EA4");
            // If the container has no connection point for this interface, FindConnectionPoint
            // throws, and the exception leaves both fields unchanged.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            m_ConnectionPoint = pCP;
            m_aEventSinkHelpers = new ArrayList();
        }
        
        /// <summary>
        /// Each call creates a separate sink and a separate Advise registration, even for a handler
        /// already added. Adding the same delegate twice gives two callbacks per event and needs
        /// two removals.
        /// </summary>
        public void add_WillChangeField(RecordsetEvents_WillChangeFieldEventHandler handler) {
            // Locks on the provider instance itself. Every add_ and remove_ method uses this same
            // lock, so changes to the sink list and connection point never overlap; the finally
            // block releases it even when Advise or Init throws.
            System.Threading.Monitor.Enter(this);
            try {
                // Lazily creates the connection point on the first subscription, or again after
                // the last subscriber was removed.
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                // Advise runs before the sink is added to the list. If it throws, the sink is
                // never tracked and the remove_ methods cannot find it.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                // The cookie is kept on the sink itself so that remove_WillChangeField can later
                // find it from the matching delegate.
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WillChangeFieldDelegate = handler;
                // The sink joins the shared list whatever the event, so the list count covers all
                // recordset subscriptions.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes at most one registration: the first sink in list order whose WillChangeField
        /// delegate equals the handler. A handler that was never added, or null, matches nothing
        /// and leaves state unchanged.
        /// </summary>
        public void remove_WillChangeField(RecordsetEvents_WillChangeFieldEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                // Null means no add has run since construction or since the last sink was removed,
                // so there is nothing to unadvise.
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                // count is read before removal, so count <= 1 below means the list held just this
                // sink and is now empty.
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                // Guards the do-while loop, which would otherwise read index 0 of an empty list.
                // The list can be empty but non-null if Init ran and Advise then threw.
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Delegate Equals compares the invocation list of target and method, so a
                        // new delegate built from the same method on the same object matches the
                        // one stored by add_WillChangeField.
                        if ((((sinkHelper.m_WillChangeFieldDelegate != null) 
                                    && sinkHelper.m_WillChangeFieldDelegate.Equals(handler)) 
                                    == true)) {
                            // Example: sinks A(WillMove), B(WillChangeField), C(FetchComplete)
                            // with handler B: count is 3, index 0 is skipped, and B at index 1 is
                            // removed and unadvised. Because 3 > 1, the connection point stays for
                            // A and C.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Last sink gone: the COM connection point is released and both fields
                            // are nulled, so the next add_ method runs Init again.
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Stops after the first match because RemoveAt has shifted later
                            // elements and count is now out of date.
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same steps as add_WillChangeField, storing the handler in the sink's FieldChangeComplete
        /// slot; the sink joins the same shared list.
        /// </summary>
        public void add_FieldChangeComplete(RecordsetEvents_FieldChangeCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_FieldChangeCompleteDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same search and teardown as remove_WillChangeField, matching on the FieldChangeComplete
        /// delegate. A sink for another event never matches here, because its FieldChangeComplete
        /// slot is null.
        /// </summary>
        public void remove_FieldChangeComplete(RecordsetEvents_FieldChangeCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_FieldChangeCompleteDelegate != null) 
                                    && sinkHelper.m_FieldChangeCompleteDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // count holds the list size before RemoveAt, so this is true only when
                            // the removed sink was the last one of any event kind.
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers one more sink whose WillChangeRecord delegate is the handler, initializing the
        /// connection point first if needed.
        /// </summary>
        public void add_WillChangeRecord(RecordsetEvents_WillChangeRecordEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WillChangeRecordDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unadvises and drops the first sink whose WillChangeRecord delegate equals the handler,
        /// releasing the connection point if that sink was the last one.
        /// </summary>
        public void remove_WillChangeRecord(RecordsetEvents_WillChangeRecordEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_WillChangeRecordDelegate != null) 
                                    && sinkHelper.m_WillChangeRecordDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same registration steps as the other add_ methods, storing the handler in the
        /// RecordChangeComplete slot.
        /// </summary>
        public void add_RecordChangeComplete(RecordsetEvents_RecordChangeCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_RecordChangeCompleteDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Finds the first sink whose RecordChangeComplete delegate equals the handler; a null
        /// delegate slot is skipped before Equals is called.
        /// </summary>
        public void remove_RecordChangeComplete(RecordsetEvents_RecordChangeCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_RecordChangeCompleteDelegate != null) 
                                    && sinkHelper.m_RecordChangeCompleteDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes the handler through a new sink whose WillChangeRecordset delegate is set.
        /// </summary>
        public void add_WillChangeRecordset(RecordsetEvents_WillChangeRecordsetEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WillChangeRecordsetDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same single-match removal, keyed on the WillChangeRecordset delegate.
        /// </summary>
        public void remove_WillChangeRecordset(RecordsetEvents_WillChangeRecordsetEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_WillChangeRecordsetDelegate != null) 
                                    && sinkHelper.m_WillChangeRecordsetDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Adds a sink that forwards RecordsetChangeComplete callbacks to the handler.
        /// </summary>
        public void add_RecordsetChangeComplete(RecordsetEvents_RecordsetChangeCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_RecordsetChangeCompleteDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one RecordsetChangeComplete subscription and tears down the connection point
        /// when the shared list empties.
        /// </summary>
        public void remove_RecordsetChangeComplete(RecordsetEvents_RecordsetChangeCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_RecordsetChangeCompleteDelegate != null) 
                                    && sinkHelper.m_RecordsetChangeCompleteDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers a separate sink for the WillMove handler; the cookie from Advise is stored
        /// before the sink is tracked.
        /// </summary>
        public void add_WillMove(RecordsetEvents_WillMoveEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WillMoveDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Walks the list from index 0 and stops at the first sink whose WillMove delegate equals
        /// the handler.
        /// </summary>
        public void remove_WillMove(RecordsetEvents_WillMoveEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_WillMoveDelegate != null) 
                                    && sinkHelper.m_WillMoveDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same registration steps, with the handler placed in the MoveComplete slot.
        /// </summary>
        public void add_MoveComplete(RecordsetEvents_MoveCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MoveCompleteDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same single-match removal, keyed on the MoveComplete delegate.
        /// </summary>
        public void remove_MoveComplete(RecordsetEvents_MoveCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_MoveCompleteDelegate != null) 
                                    && sinkHelper.m_MoveCompleteDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers a sink whose EndOfRecordset delegate is the handler, which can write back both
        /// ref arguments of the callback.
        /// </summary>
        public void add_EndOfRecordset(RecordsetEvents_EndOfRecordsetEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_EndOfRecordsetDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first matching EndOfRecordset subscription; if none matches, the loop ends
        /// without changing anything.
        /// </summary>
        public void remove_EndOfRecordset(RecordsetEvents_EndOfRecordsetEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_EndOfRecordsetDelegate != null) 
                                    && sinkHelper.m_EndOfRecordsetDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers a sink forwarding FetchProgress callbacks to the handler.
        /// </summary>
        public void add_FetchProgress(RecordsetEvents_FetchProgressEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_FetchProgressDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same single-match removal, keyed on the FetchProgress delegate.
        /// </summary>
        public void remove_FetchProgress(RecordsetEvents_FetchProgressEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_FetchProgressDelegate != null) 
                                    && sinkHelper.m_FetchProgressDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers a sink forwarding FetchComplete callbacks to the handler.
        /// </summary>
        public void add_FetchComplete(RecordsetEvents_FetchCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                RecordsetEvents_SinkHelper sinkHelper = new RecordsetEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_FetchCompleteDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first sink whose FetchComplete delegate equals the handler and releases the
        /// connection point if that leaves no sinks.
        /// </summary>
        public void remove_FetchComplete(RecordsetEvents_FetchCompleteEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_aEventSinkHelpers == null)) {
                    return;
                }
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count) {
                    do {
                        RecordsetEvents_SinkHelper sinkHelper = ((RecordsetEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if ((((sinkHelper.m_FetchCompleteDelegate != null) 
                                    && sinkHelper.m_FetchCompleteDelegate.Equals(handler)) 
                                    == true)) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((count <= 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                ;
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only casts the container; the connection point is not looked up until the first add_
        /// call. An object that does not implement IConnectionPointContainer makes the cast throw
        /// InvalidCastException here.
        /// </summary>
        public RecordsetEvents_EventProvider(object container) {
            m_ConnectionPointContainer = ((IConnectionPointContainer)(container));
        }
        
        public void Dispose() {
            // Gets Object.Finalize through reflection and invokes it on this instance.
            // MethodInfo.Invoke dispatches virtual methods to the most derived override, so any
            // finalizer declared for this class runs now.
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            // Stops the garbage collector from finalizing this instance again after the call
            // above.
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    /// Same role as RecordsetEvents_SinkHelper, for connection callbacks. It is attributed the same
    /// way, so COM sees only the ConnectionEvents interface.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class ConnectionEvents_SinkHelper : ConnectionEvents {
        
        /// <summary>
        /// Each of these fields receives one connection callback; a null field makes that callback
        /// a no-op on this sink.
        /// </summary>
        public ConnectionEvents_InfoMessageEventHandler m_InfoMessageDelegate;
        
        public ConnectionEvents_BeginTransCompleteEventHandler m_BeginTransCompleteDelegate;
        
        public ConnectionEvents_CommitTransCompleteEventHandler m_CommitTransCompleteDelegate;
        
        public ConnectionEvents_RollbackTransCompleteEventHandler m_RollbackTransCompleteDelegate;
        
        public ConnectionEvents_WillExecuteEventHandler m_WillExecuteDelegate;
        
        public ConnectionEvents_ExecuteCompleteEventHandler m_ExecuteCompleteDelegate;
        
        public ConnectionEvents_WillConnectEventHandler m_WillConnectDelegate;
        
        public ConnectionEvents_ConnectCompleteEventHandler m_ConnectCompleteDelegate;
        
        public ConnectionEvents_DisconnectEventHandler m_DisconnectDelegate;
        
        /// <summary>
        /// Advise cookie for this sink, needed later to unadvise it.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// param1 is passed by ref, so a status the handler sets goes back to the COM caller.
        /// </summary>
        public void InfoMessage(Error param0, ref EventStatusEnum param1, Connection param2) {
            if ((this.m_InfoMessageDelegate != null)) {
                this.m_InfoMessageDelegate(param0, ref param1, param2);
            }
            else {
            }
        }
        
        /// <summary>
        /// Only the status argument is by reference; the int, the Error and the connection are
        /// passed as values.
        /// </summary>
        public void BeginTransComplete(int param0, Error param1, ref EventStatusEnum param2, Connection param3) {
            if ((this.m_BeginTransCompleteDelegate != null)) {
                this.m_BeginTransCompleteDelegate(param0, param1, ref param2, param3);
            }
            else {
            }
        }
        
        /// <summary>
        /// Same argument layout as InfoMessage, routed to the CommitTransComplete delegate.
        /// </summary>
        public void CommitTransComplete(Error param0, ref EventStatusEnum param1, Connection param2) {
            if ((this.m_CommitTransCompleteDelegate != null)) {
                this.m_CommitTransCompleteDelegate(param0, ref param1, param2);
            }
            else {
            }
        }
        
        /// <summary>
        /// Same argument layout as CommitTransComplete, routed to its own delegate field.
        /// </summary>
        public void RollbackTransComplete(Error param0, ref EventStatusEnum param1, Connection param2) {
            if ((this.m_RollbackTransCompleteDelegate != null)) {
                this.m_RollbackTransCompleteDelegate(param0, ref param1, param2);
            }
            else {
            }
        }
        
        /// <summary>
        /// The first five arguments are ref: the string, the two enums, the int and the status.
        /// Values the handler writes to any of them go back to the caller, while the command,
        /// recordset and connection are passed by value.
        /// </summary>
        public void WillExecute(ref string param0, ref CursorTypeEnum param1, ref LockTypeEnum param2, ref int param3, ref EventStatusEnum param4, Command param5, Recordset param6, Connection param7) {
            if ((this.m_WillExecuteDelegate != null)) {
                this.m_WillExecuteDelegate(ref param0, ref param1, ref param2, ref param3, ref param4, param5, param6, param7);
            }
            else {
            }
        }
        
        /// <summary>
        /// Forwards six arguments; only param2, the status, can be changed by the handler.
        /// </summary>
        public void ExecuteComplete(int param0, Error param1, ref EventStatusEnum param2, Command param3, Recordset param4, Connection param5) {
            if ((this.m_ExecuteCompleteDelegate != null)) {
                this.m_ExecuteCompleteDelegate(param0, param1, ref param2, param3, param4, param5);
            }
            else {
            }
        }
        
        /// <summary>
        /// The three strings, the int and the status are all ref, so the handler can replace any of
        /// them before the callback returns.
        /// </summary>
        public void WillConnect(ref string param0, ref string param1, ref string param2, ref int param3, ref EventStatusEnum param4, Connection param5) {
            if ((this.m_WillConnectDelegate != null)) {
                this.m_WillConnectDelegate(ref param0, ref param1, ref param2, ref param3, ref param4, param5);
            }
            else {
            }
        }
        
        /// <summary>
        /// Passes the Error and the connection by value and the status by ref.
        /// </summary>
        public void ConnectComplete(Error param0, ref EventStatusEnum param1, Connection param2) {
            if ((this.m_ConnectCompleteDelegate != null)) {
                this.m_ConnectCompleteDelegate(param0, ref param1, param2);
            }
            else {
            }
        }
        
        /// <summary>
        /// Takes just the by-ref status and the connection.
        /// </summary>
        public void Disconnect(ref EventStatusEnum param0, Connection param1) {
            if ((this.m_DisconnectDelegate != null)) {
                this.m_DisconnectDelegate(ref param0, param1);
            }
            else {
            }
        }
        
        /// <summary>
        /// Internal constructor; the assignments match field defaults, so a new sink forwards
        /// nothing until one delegate field is set.
        /// </summary>
        internal ConnectionEvents_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_InfoMessageDelegate = null;
            this.m_BeginTransCompleteDelegate = null;
            this.m_CommitTransCompleteDelegate = null;
            this.m_RollbackTransCompleteDelegate = null;
            this.m_WillExecuteDelegate = null;
            this.m_ExecuteCompleteDelegate = null;
            this.m_WillConnectDelegate = null;
            this.m_ConnectCompleteDelegate = null;
            this.m_DisconnectDelegate = null;
        }
    }
}
