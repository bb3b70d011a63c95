/*
 * Connects .NET handlers for the script control's Error and Timeout events to its COM connection
 * point. The constructor keeps the control's connection-point container. The first add finds the
 * connection point and creates the sink list; each add advises a new sink helper carrying one
 * delegate and saves its cookie. Each remove unadvises the first sink whose delegate for that
 * event matches. When the last remaining sink goes, the connection point is released and both
 * fields are nulled, so a later add starts again from Init; adds and removes lock on the instance.
 */
namespace MSScriptControl
{
    internal sealed partial class DScriptControlSource_EventProvider : MSScriptControl.DScriptControlSource_Event, System.IDisposable
    {
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer
            m_ConnectionPointContainer;
        /// <summary>
        /// Holds every advised sink for both events; null before the first add and after the last
        /// remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        private void Init ()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPointLocal = null;
            // Event interface ID given as sixteen raw bytes. The connection point found for it is
            // shared by Error and Timeout subscriptions.
            System.Guid riid = new System.Guid(new byte[] { 96, 125, 22, 139, 5, 134, 208, 17, 171, 203, 0, 160, 201, 15, 255, 192 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid,
                out connectionPointLocal);
            this.m_ConnectionPoint = connectionPointLocal;
            // Created only alongside the connection point, so the two fields are either both null
            // or both set.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        /// <summary>
        /// Adding the same handler twice advises two sinks, and two removes are needed to take both
        /// out.
        /// </summary>
        public void add_Error (
            MSScriptControl.DScriptControlSource_ErrorEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                MSScriptControl.DScriptControlSource_SinkHelper sinkHelper = new
                    MSScriptControl.DScriptControlSource_SinkHelper();
                int cookie = 0;
                // If Advise throws, the cookie and delegate are not stored and the sink is not
                // listed, while finally still exits the lock.
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ErrorDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Nothing changes when no Error sink equals the argument, or when no handler has been
        /// added since the last full release.
        /// </summary>
        public void remove_Error (
            MSScriptControl.DScriptControlSource_ErrorEventHandler param0)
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
                            MSScriptControl.DScriptControlSource_SinkHelper sinkHelper =
                                ((MSScriptControl.DScriptControlSource_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            // Sinks from add_Timeout have a null Error field and are skipped.
                            if (((sinkHelper.m_ErrorDelegate != null) && ((sinkHelper.m_ErrorDelegate.
                                Equals(param0)
                                ? 1
                                : 0) != 0)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(
                                    sinkHelper.m_dwCookie);
                                // The count was taken before RemoveAt. A count of 2 or more means
                                // other sinks still use the connection point; exactly 1 means this
                                // was the last, so it is released.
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
        /// Shares the list and connection point with add_Error, so no second lookup happens if an
        /// Error handler is already advised.
        /// </summary>
        public void add_Timeout (
            MSScriptControl.DScriptControlSource_TimeoutEventHandler param0)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                MSScriptControl.DScriptControlSource_SinkHelper sinkHelper = new
                    MSScriptControl.DScriptControlSource_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_TimeoutDelegate = param0;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Example: with one Error and one Timeout handler advised, removing the Timeout one sees a
        /// count of 2, unadvises it and returns, keeping the connection point for the Error sink.
        /// </summary>
        public void remove_Timeout (
            MSScriptControl.DScriptControlSource_TimeoutEventHandler param0)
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
                            MSScriptControl.DScriptControlSource_SinkHelper sinkHelper =
                                ((MSScriptControl.DScriptControlSource_SinkHelper)
                                m_aEventSinkHelpers[index]);
                            if (((sinkHelper.m_TimeoutDelegate != null) && 
                                ((sinkHelper.m_TimeoutDelegate.Equals(param0)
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
                                // After this, a new add calls Init again, which looks the
                                // connection point up from the container kept by the constructor.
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
        /// The argument must expose the connection-point container interface or the cast throws.
        /// Nothing is advised until an add runs.
        /// </summary>
        public DScriptControlSource_EventProvider (object param0)
        {
            this.m_ConnectionPointContainer =
                (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)
                param0;
        }
        public void Dispose ()
        {
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            // Keeps the runtime from finalizing this instance later.
            System.GC.SuppressFinalize(this);
        }
    }
}
