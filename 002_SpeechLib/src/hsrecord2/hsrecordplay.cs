/*
 * Bridges the record-and-play component's single ErrorDetected notification to .NET delegates
 * using the same connection-point scheme as the telephony control. The provider looks up the
 * connection point on the first add and advises one helper per added handler, storing each helper
 * with its cookie. Removing a handler unadvises the first matching helper and releases the
 * connection point when none remain. The error text is passed by reference all the way from the
 * component's callback to the handler.
 */
namespace hsrecord2
{
    
    
    /// <summary>
    /// Sink object given to Advise; one instance per added handler, carrying that handler's
    /// delegate.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __hsrecordplay_SinkHelper : __hsrecordplay
    {       
        
        public __hsrecordplay_ErrorDetectedEventHandler m_ErrorDetectedDelegate;
        
        /// <summary>
        /// Cookie from Advise, used by remove to disconnect this helper alone.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// The string is passed by reference through to the handler, so a value the handler assigns
        /// to it goes back to the caller of ErrorDetected.
        /// </summary>
        public void ErrorDetected(ref string param0)
        {
            if ((this.m_ErrorDetectedDelegate != null))
            {
                this.m_ErrorDetectedDelegate(ref param0);
            }
        }
        
        /// <summary>
        /// Starts unconnected; the provider sets the cookie and delegate right after Advise.
        /// </summary>
        internal __hsrecordplay_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ErrorDetectedDelegate = null;
        }
    }
    
    /// <summary>
    /// Gestion des événements COM.
    /// </summary>
    internal sealed partial class __hsrecordplay_EventProvider : __hsrecordplay_Event, global::System.IDisposable
    {
        
        /// <summary>
        /// Set by the constructor; used by Init to find the ErrorDetected connection point.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Advised helpers; null before the first add and after the last remove.
        /// </summary>
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null means not connected, which makes the next add run Init.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Démarrage des événements.
        /// </summary>
        private void Init()
        {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP;
            // Interface identifier used to select the component's event connection point from the
            // container.
            global::System.Guid iid = new global::System.Guid(new byte[] { 16, 171, 224, 189, 92, 43, 177, 65, 151, 156, 89, 51, 26, 106, 124, 39 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref iid, out pCP);
            this.m_ConnectionPoint = pCP;
            this.m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }

        /// <summary>
        /// Under the lock, connects on first use, advises a new helper, and only then records its
        /// cookie and delegate and stores it; adding the same handler twice makes it run twice.
        /// </summary>
        public void add_ErrorDetected(__hsrecordplay_ErrorDetectedEventHandler value)
        {
            lock(this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __hsrecordplay_SinkHelper sinkHelper = new __hsrecordplay_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ErrorDetectedDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose delegate equals the given one and unadvises its cookie;
        /// an unknown handler, or a call with nothing connected, changes nothing.
        /// </summary>
        public void remove_ErrorDetected(__hsrecordplay_ErrorDetectedEventHandler value)
        {
            lock(this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        __hsrecordplay_SinkHelper sinkHelper = ((__hsrecordplay_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((sinkHelper.m_ErrorDetectedDelegate != null) 
                                    && (sinkHelper.m_ErrorDetectedDelegate.Equals(value) != false)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Count was read before RemoveAt, so 1 means the last helper is gone;
                            // the connection point is then released and both fields reset, so the
                            // next add calls Init again.
                            if ((count <= 1))
                            {
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Throws InvalidCastException if the object is not a connection point container.
        /// </summary>
        public __hsrecordplay_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Only suppresses finalization; advised helpers remain connected until their handlers are
        /// removed.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (this.m_ConnectionPoint != null)
                {
                    foreach (__hsrecordplay_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                }
            }
            catch (global::System.Exception)
            {
            }
            global::System.GC.SuppressFinalize(this);
        }        
    }
}
