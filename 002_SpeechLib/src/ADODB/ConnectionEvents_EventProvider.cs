/*
 * Bridges the COM connection-point events of an ADODB connection to .NET event handlers. The
 * constructor keeps the source object's connection-point container. The first handler added to any
 * event looks up one connection point and creates the sink list, and every add then advises a new
 * sink helper holding just that delegate and records its cookie. Removing a handler scans the list
 * for the first sink whose delegate for that event equals it and unadvises it. When the list held
 * only that sink, the connection point is released and both fields are cleared, so the next add
 * starts over. Every add and remove locks on the instance.
 */
namespace ADODB
{
    internal sealed partial class ConnectionEvents_EventProvider : ADODB.ConnectionEvents_Event, System.IDisposable
    {
        /// <summary>
        /// Source object cast to the container interface in the constructor. It is kept for the
        /// provider's lifetime so Init can look the connection point up again after the last
        /// handler has been removed.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer
            m_ConnectionPointContainer;
        /// <summary>
        /// One sink helper per subscription, in the order added. It is null until the first add and
        /// null again after the last remove, which is why every remove checks it before reading
        /// Count.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Single connection point shared by all events of this provider. Null means no sinks are
        /// advised and the next add must call Init first.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Called only from an add method, while the lock is held and the connection point is null.
        /// </summary>
        private void Init ()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPointLocal = null;
            // Event interface ID given as sixteen raw bytes in the Guid byte-array layout. It
            // selects which connection point the container returns, so every sink advised through
            // it must implement that interface.
            System.Guid riid = new System.Guid(new byte[] { 0, 4, 0, 0, 0, 0, 16, 0, 128, 0, 0, 170, 0, 109, 46, 164 });
            // A failing HRESULT surfaces as an exception here, leaving both fields below
            // unchanged, so the next add tries the lookup again.
            m_ConnectionPointContainer.FindConnectionPoint(ref riid,
                out connectionPointLocal);
            this.m_ConnectionPoint = connectionPointLocal;
            // The list is created fresh and only together with the connection point, so the two
            // fields are either both null or both set.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        /// <summary>
        /// Each call advises a new sink, even for a delegate already added. Adding the same handler
        /// twice therefore leaves two advised sinks and needs two removes.
        /// </summary>
        public void add_InfoMessage (
            ADODB.ConnectionEvents_InfoMessageEventHandler param0)
        {
            // Locking on the instance serializes adds, removes and the lazy Init, so two first
            // subscribers cannot create two connection points.
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                // The connection point calls every advised sink, so each subscription gets its own
                // helper rather than sharing one.
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                // Advise runs before the cookie and delegate are stored and before the sink is
                // listed. If it throws, nothing is recorded and finally still releases the lock.
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                // The cookie is the only handle Unadvise accepts, so it is kept on the sink for
                // the matching remove.
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_InfoMessageDelegate = param0;
                // Listing the sink keeps a .NET reference to the helper and lets a remove find it
                // by its delegate.
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Does nothing when the list is null (no add yet, or all removed) or when no sink's
        /// InfoMessage delegate equals the argument, which includes a null argument.
        /// </summary>
        public void remove_InfoMessage (
            ADODB.ConnectionEvents_InfoMessageEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    // The count is read before any removal. The loop ends on the first match, so
                    // the indexes that RemoveAt shifts are never used.
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            // Delegate equality compares target and method, so a new delegate
                            // wrapping the same method on the same object still matches. The ?:
                            // form just yields the Equals result.
                            if (((sinkHelper.m_InfoMessageDelegate != null) && 
                                ((sinkHelper.m_InfoMessageDelegate.Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                // Only the first matching sink is removed, so duplicates added
                                // earlier stay advised.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // Unadvise follows RemoveAt, so even if it throws, the sink is
                                // already out of the list.
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                // Example: with 3 sinks the saved count is 3, so the method
                                // returns leaving 2. With 1 sink the count is 1 and the list is
                                // now empty, so the connection point is released below.
                                if ((count > 1))
                                {
                                    return;
                                }
                                // Releasing the wrapper and nulling both fields returns the
                                // provider to its initial state. The next add calls Init, which
                                // asks the kept container for the connection point again.
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Same subscription steps as add_InfoMessage; only the BeginTransComplete delegate field
        /// is assigned on the new sink.
        /// </summary>
        public void add_BeginTransComplete (
            ADODB.ConnectionEvents_BeginTransCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // The null check is on the connection point, not the list, and decides whether
                // Init runs; Init sets both together.
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_BeginTransCompleteDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Matches only on the BeginTransComplete delegate, so a sink added through another event
        /// is never removed here, even if it wraps the same method.
        /// </summary>
        public void remove_BeginTransComplete (
            ADODB.ConnectionEvents_BeginTransCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            // Sinks created by other add methods have this field null and are
                            // skipped by the first test.
                            if (((sinkHelper.m_BeginTransCompleteDelegate != null)
                                && ((sinkHelper.m_BeginTransCompleteDelegate.Equals(
                                param0)
                                ? 1
                                : 0) != 0)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                // The release depends on the count before RemoveAt, so it happens
                                // only when this was the last sink of any event, not the last of
                                // this event. Example: with one InfoMessage and one
                                // BeginTransComplete sink, removing the latter keeps the
                                // connection point.
                                if ((count > 1))
                                {
                                    return;
                                }
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Subscriptions to every event share one connection point and one list. Adding here after,
        /// say, an InfoMessage add reuses them without calling Init.
        /// </summary>
        public void add_CommitTransComplete (
            ADODB.ConnectionEvents_CommitTransCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                // The cookie returned here identifies this one connection at the connection point
                // and is stored on this sink only.
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_CommitTransCompleteDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Removing a handler that was never added, or one already removed, leaves the list and
        /// connection point as they were.
        /// </summary>
        public void remove_CommitTransComplete (
            ADODB.ConnectionEvents_CommitTransCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            if (((sinkHelper.m_CommitTransCompleteDelegate != null)
                                && ((sinkHelper.m_CommitTransCompleteDelegate.
                                Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                // RemoveAt shifts later sinks down by one, which does not matter
                                // because the method returns right after.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                if ((count > 1))
                                {
                                    return;
                                }
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Calls may come from any thread; Monitor.Enter blocks until a concurrent add or remove on
        /// this provider finishes.
        /// </summary>
        public void add_RollbackTransComplete (
            ADODB.ConnectionEvents_RollbackTransCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_RollbackTransCompleteDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Scans from index 0, so of several equal delegates the earliest-added sink is removed
        /// first.
        /// </summary>
        public void remove_RollbackTransComplete (
            ADODB.ConnectionEvents_RollbackTransCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            if (((sinkHelper.m_RollbackTransCompleteDelegate !=
                                null)
                                && ((sinkHelper.m_RollbackTransCompleteDelegate.
                                Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                if ((count > 1))
                                {
                                    return;
                                }
                                // Release is skipped while any other sink remains, since those
                                // sinks are still advised on this connection point.
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// No check is made for an existing equal delegate. Each call adds one more advised sink.
        /// </summary>
        public void add_WillExecute (
            ADODB.ConnectionEvents_WillExecuteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WillExecuteDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Example: WillExecute added twice and removed once leaves one sink with that delegate
        /// still advised.
        /// </summary>
        public void remove_WillExecute (
            ADODB.ConnectionEvents_WillExecuteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            if (((sinkHelper.m_WillExecuteDelegate != null) && 
                                ((sinkHelper.m_WillExecuteDelegate.Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                if ((count > 1))
                                {
                                    return;
                                }
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Lock, lazy Init, Advise, store cookie and delegate, list the sink: every add method here
        /// follows this order.
        /// </summary>
        public void add_ExecuteComplete (
            ADODB.ConnectionEvents_ExecuteCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ExecuteCompleteDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// The lock is taken before the null test, so a concurrent final remove cannot null the
        /// list between the test and the scan.
        /// </summary>
        public void remove_ExecuteComplete (
            ADODB.ConnectionEvents_ExecuteCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            if (((sinkHelper.m_ExecuteCompleteDelegate != null) &&
                                ((sinkHelper.m_ExecuteCompleteDelegate.Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                if ((count > 1))
                                {
                                    return;
                                }
                                // ReleaseComObject decrements the wrapper's reference count. The
                                // field is nulled right after so the released wrapper is not used
                                // again.
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Can be called again after the last handler of any event was removed; Init then rebuilds
        /// the list and finds the connection point anew.
        /// </summary>
        public void add_WillConnect (
            ADODB.ConnectionEvents_WillConnectEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WillConnectDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Holds the lock across Unadvise, so another thread cannot release the connection point
        /// during the call.
        /// </summary>
        public void remove_WillConnect (
            ADODB.ConnectionEvents_WillConnectEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            if (((sinkHelper.m_WillConnectDelegate != null) && 
                                ((sinkHelper.m_WillConnectDelegate.Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                // A count of 2 here means one sink remains after removal, so the
                                // connection point stays; a count of 1 means none remain.
                                if ((count > 1))
                                {
                                    return;
                                }
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// On first use the list comes from Init. The Add below relies on that, since the list is
        /// null before then.
        /// </summary>
        public void add_ConnectComplete (
            ADODB.ConnectionEvents_ConnectCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ConnectCompleteDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Returns on both paths after a match, so at most one sink and one cookie change per call.
        /// </summary>
        public void remove_ConnectComplete (
            ADODB.ConnectionEvents_ConnectCompleteEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            if (((sinkHelper.m_ConnectCompleteDelegate != null) &&
                                ((sinkHelper.m_ConnectCompleteDelegate.Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                if ((count > 1))
                                {
                                    return;
                                }
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// The delegate is stored after Advise returns, while this thread still holds the lock.
        /// </summary>
        public void add_Disconnect (
            ADODB.ConnectionEvents_DisconnectEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                ADODB.ConnectionEvents_SinkHelper sinkHelper = new
                    ADODB.ConnectionEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DisconnectDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// After a full release here, m_aEventSinkHelpers is null again, so further removes return
        /// at once until another add.
        /// </summary>
        public void remove_Disconnect (
            ADODB.ConnectionEvents_DisconnectEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count))
                    {
                        do
                        {
                            ADODB.ConnectionEvents_SinkHelper sinkHelper =
                                ((ADODB.ConnectionEvents_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            if (((sinkHelper.m_DisconnectDelegate != null) && 
                                ((sinkHelper.m_DisconnectDelegate.Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                if ((count > 1))
                                {
                                    return;
                                }
                                System.Runtime.InteropServices.Marshal.
                                    ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            index++;
                        } 
                        while ((index < count));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// The cast throws InvalidCastException if the argument does not expose the container
        /// interface. No connection point is looked up until the first add.
        /// </summary>
        public ConnectionEvents_EventProvider (object param0)
        {
            this.m_ConnectionPointContainer =
                (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)
                param0;
        }
        public void Dispose ()
        {
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            // Keeps the runtime from calling the finalizer for this instance later.
            System.GC.SuppressFinalize(this);
        }
    }
}
