/*
 * Bridges the telephony control's COM notifications to .NET delegates. The provider wraps the
 * control's IConnectionPointContainer. The first handler added for any event looks up the
 * connection point once. Every add then registers a new sink helper with Advise and stores it,
 * with its cookie, in a shared list. When the control fires a notification, every advised helper
 * receives it, and each calls its one delegate only if that delegate is set. Removing a handler
 * unadvises the first helper whose delegate equals it; when the last helper goes, the connection
 * point is released, so the next add starts again from Init.
 */
namespace SCPHCTRLLib
{
    
    
    /// <summary>
    /// Sink object handed to the control's connection point; one instance is created per added
    /// handler, and exactly one of its six delegate fields is ever set, by the provider's add
    /// method for that event.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class _ScPhCtrlEvents_SinkHelper : _ScPhCtrlEvents
    {
        
        /// <summary>
        /// Delegate fields are public so the provider can assign and compare them directly; all but
        /// one stay null for the helper's whole life.
        /// </summary>
        public _ScPhCtrlEvents_ShortEventEventHandler m_ShortEventDelegate;
        public _ScPhCtrlEvents_LongEventEventHandler m_LongEventDelegate;
        public _ScPhCtrlEvents_PlayDoneEventHandler m_PlayDoneDelegate;
        public _ScPhCtrlEvents_RecordDoneEventHandler m_RecordDoneDelegate;
        public _ScPhCtrlEvents_WaveInGainChangedEventHandler m_WaveInGainChangedDelegate;
        public _ScPhCtrlEvents_WaveOutVolumeChangedEventHandler m_WaveOutVolumeChangedDelegate;
        /// <summary>
        /// Cookie returned by Advise for this helper; the provider passes it back to Unadvise to
        /// disconnect exactly this helper and no other.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Every advised helper receives every notification, because Advise registers the whole
        /// event interface, so this null check is what limits a ShortEvent to the helpers created
        /// by add_ShortEvent; a helper built for PlayDone returns here without effect.
        /// </summary>
        public void ShortEvent(int param0, int param1)
        {
            if ((this.m_ShortEventDelegate != null))
            {
                this.m_ShortEventDelegate(param0, param1);
            }
        }
        
        /// <summary>
        /// Same dispatch as ShortEvent; the string argument is passed on to the handler unchanged.
        /// </summary>
        public void LongEvent(int param0, int param1, string param2)
        {
            if ((this.m_LongEventDelegate != null))
            {
                this.m_LongEventDelegate(param0, param1, param2);
            }
        }
        
        /// <summary>
        /// The four single-argument notifications below follow the same pattern: forward the value
        /// if this helper carries that event's delegate, otherwise do nothing.
        /// </summary>
        public void PlayDone(int param0)
        {
            if ((this.m_PlayDoneDelegate != null))
            {
                this.m_PlayDoneDelegate(param0);
            }
        }
        
        public void RecordDone(int param0)
        {
            if ((this.m_RecordDoneDelegate != null))
            {
                this.m_RecordDoneDelegate(param0);
            }
        }
        
        public void WaveInGainChanged(int param0)
        {
            if ((this.m_WaveInGainChangedDelegate != null))
            {
                this.m_WaveInGainChangedDelegate(param0);
            }
        }
        
        public void WaveOutVolumeChanged(int param0)
        {
            if ((this.m_WaveOutVolumeChangedDelegate != null))
            {
                this.m_WaveOutVolumeChangedDelegate(param0);
            }
        }
        
        /// <summary>
        /// Starts with no cookie and no delegates; the provider fills in the cookie and one
        /// delegate right after Advise succeeds.
        /// </summary>
        internal _ScPhCtrlEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ShortEventDelegate = null;
            this.m_LongEventDelegate = null;
            this.m_PlayDoneDelegate = null;
            this.m_RecordDoneDelegate = null;
            this.m_WaveInGainChangedDelegate = null;
            this.m_WaveOutVolumeChangedDelegate = null;
        }
    }
    
    /// <summary>
    /// Implements the event add and remove accessors over one connection point, shared by all six
    /// events, and one list of helpers; both are null until the first add and return to null after
    /// the last remove.
    /// </summary>
    internal sealed partial class _ScPhCtrlEvents_EventProvider : _ScPhCtrlEvents_Event, global::System.IDisposable
    {
        
        /// <summary>
        /// Set once by the constructor and never replaced; Init asks it for the connection point
        /// each time the list has been emptied.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds every advised helper of every event type, so its count covers all six events
        /// together; that count decides when the connection point is released.
        /// </summary>
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null means "not connected"; the add methods test this field, not the list, to decide
        /// whether Init must run.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Démarrage des événements.
        /// </summary>
        private void Init()
        {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP;
            // Interface identifier passed to FindConnectionPoint to select which of the
            // container's connection points is returned.
            global::System.Guid iid = new global::System.Guid(new byte[] { 84, 136, 215, 133, 178, 20, 210, 17, 135, 127, 0, 64, 149, 3, 116, 207 });
            // If the container has no connection point for this identifier, the COM call fails and
            // the exception leaves add before any helper is advised or stored.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref iid, out pCP);
            this.m_ConnectionPoint = pCP;
            // A new list is made on every Init, so helpers from an earlier, fully emptied cycle
            // are never mixed with new ones.
            this.m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }
        
        /// <summary>
        /// ShortEvent (add).
        /// </summary>
        public void add_ShortEvent(_ScPhCtrlEvents_ShortEventEventHandler value)
        {
            // Locking the provider keeps Init, Advise and the list update together, so two threads
            // adding at once cannot both run Init or each see half-built state.
            lock(this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                // A new helper per handler, even for a handler already added, so adding the same
                // delegate twice advises twice and it then runs twice per notification.
                _ScPhCtrlEvents_SinkHelper sinkHelper = new _ScPhCtrlEvents_SinkHelper();
                int cookie = 0;
                // Advise must come before the helper is stored: if it throws, nothing is added to
                // the list and the counts stay consistent.
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                // Stored so the matching remove can call Unadvise with it.
                sinkHelper.m_dwCookie = cookie;
                // The delegate is set after Advise; a notification arriving in between reaches the
                // helper while the field is still null and is skipped.
                sinkHelper.m_ShortEventDelegate = value;
                // Kept so remove can find the helper by delegate and so the list count tracks how
                // many helpers are connected.
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        
        /// <summary>
        /// ShortEvent (remove).
        /// </summary>
        public void remove_ShortEvent(_ScPhCtrlEvents_ShortEventEventHandler value)
        {
            // Same lock as add, so a remove cannot interleave with an add that is running Init or
            // Advise.
            lock(this)
            {
                // A null list means nothing is connected, so removing a handler never added, or
                // removing after the last one, does nothing.
                if ((this.m_aEventSinkHelpers != null))
                {
                    // The count is taken before removal and the loop stops right after one
                    // removal, so indexing stays valid even though the list shrinks.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        _ScPhCtrlEvents_SinkHelper sinkHelper = ((_ScPhCtrlEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        // Delegate equality compares target and method, so an equal delegate built
                        // elsewhere still matches; only the first matching helper is removed, so a
                        // handler added twice needs two removes.
                        if (((sinkHelper.m_ShortEventDelegate != null) 
                                    && (sinkHelper.m_ShortEventDelegate.Equals(value) != false)))
                        {
                            // Removed from the list before Unadvise; if Unadvise throws, the
                            // helper is already out of the list and is not retried.
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Count is the size before removal, so 1 means the list is now empty.
                            // Example: two handlers added gives count 2, removing one keeps the
                            // connection; the next remove sees count 1 and tears it down.
                            if ((count <= 1))
                            {
                                // Releases this wrapper's reference to the connection point;
                                // setting both fields to null then makes the next add call Init
                                // again.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Stops after one match so exactly one subscription is undone per
                            // remove call.
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// LongEvent (add).
        /// </summary>
        public void add_LongEvent(_ScPhCtrlEvents_LongEventEventHandler value)
        {
            // Same add pattern as ShortEvent; only the delegate field set on the new helper
            // differs.
            lock(this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _ScPhCtrlEvents_SinkHelper sinkHelper = new _ScPhCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_LongEventDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        
        /// <summary>
        /// LongEvent (remove).
        /// </summary>
        public void remove_LongEvent(_ScPhCtrlEvents_LongEventEventHandler value)
        {
            // Same remove pattern as ShortEvent, matching on the LongEvent delegate; the shared
            // count still covers helpers of all events.
            lock(this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        _ScPhCtrlEvents_SinkHelper sinkHelper = ((_ScPhCtrlEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((sinkHelper.m_LongEventDelegate != null) 
                                    && (sinkHelper.m_LongEventDelegate.Equals(value) != false)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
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
        /// PlayDone (add).
        /// </summary>
        public void add_PlayDone(_ScPhCtrlEvents_PlayDoneEventHandler value)
        {
            // Same add pattern; the helper forwards only PlayDone.
            lock(this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _ScPhCtrlEvents_SinkHelper sinkHelper = new _ScPhCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_PlayDoneDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        
        /// <summary>
        /// PlayDone (remove).
        /// </summary>
        public void remove_PlayDone(_ScPhCtrlEvents_PlayDoneEventHandler value)
        {
            // Same remove pattern, matching on the PlayDone delegate.
            lock(this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        _ScPhCtrlEvents_SinkHelper sinkHelper = ((_ScPhCtrlEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((sinkHelper.m_PlayDoneDelegate != null) 
                                    && (sinkHelper.m_PlayDoneDelegate.Equals(value) != false)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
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
        /// RecordDone (add).
        /// </summary>
        public void add_RecordDone(_ScPhCtrlEvents_RecordDoneEventHandler value)
        {
            // Same add pattern; the helper forwards only RecordDone.
            lock(this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _ScPhCtrlEvents_SinkHelper sinkHelper = new _ScPhCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_RecordDoneDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        
        /// <summary>
        /// RecordDone (remove).
        /// </summary>
        public void remove_RecordDone(_ScPhCtrlEvents_RecordDoneEventHandler value)
        {
            // Same remove pattern, matching on the RecordDone delegate.
            lock(this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        _ScPhCtrlEvents_SinkHelper sinkHelper = ((_ScPhCtrlEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((sinkHelper.m_RecordDoneDelegate != null) 
                                    && (sinkHelper.m_RecordDoneDelegate.Equals(value) != false)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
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
        /// WaveInGainChanged (add).
        /// </summary>
        public void add_WaveInGainChanged(_ScPhCtrlEvents_WaveInGainChangedEventHandler value)
        {
            // Same add pattern; the helper forwards only WaveInGainChanged.
            lock(this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _ScPhCtrlEvents_SinkHelper sinkHelper = new _ScPhCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WaveInGainChangedDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        
        /// <summary>
        /// WaveInGainChanged (remove).
        /// </summary>
        public void remove_WaveInGainChanged(_ScPhCtrlEvents_WaveInGainChangedEventHandler value)
        {
            // Same remove pattern, matching on the WaveInGainChanged delegate.
            lock(this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        _ScPhCtrlEvents_SinkHelper sinkHelper = ((_ScPhCtrlEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((sinkHelper.m_WaveInGainChangedDelegate != null) 
                                    && (sinkHelper.m_WaveInGainChangedDelegate.Equals(value) != false)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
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
        /// WaveOutVolumeChanged (add).
        /// </summary>
        public void add_WaveOutVolumeChanged(_ScPhCtrlEvents_WaveOutVolumeChangedEventHandler value)
        {
            // Same add pattern; the helper forwards only WaveOutVolumeChanged.
            lock(this)
            {
                if ((this.m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _ScPhCtrlEvents_SinkHelper sinkHelper = new _ScPhCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WaveOutVolumeChangedDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        
        /// <summary>
        /// WaveOutVolumeChanged (remove).
        /// </summary>
        public void remove_WaveOutVolumeChanged(_ScPhCtrlEvents_WaveOutVolumeChangedEventHandler value)
        {
            // Same remove pattern, matching on the WaveOutVolumeChanged delegate.
            lock(this)
            {
                if ((this.m_aEventSinkHelpers != null))
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < count); index = (index + 1))
                    {
                        _ScPhCtrlEvents_SinkHelper sinkHelper = ((_ScPhCtrlEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((sinkHelper.m_WaveOutVolumeChangedDelegate != null) 
                                    && (sinkHelper.m_WaveOutVolumeChangedDelegate.Equals(value) != false)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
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
        /// Constructeur.
        /// </summary>
        public _ScPhCtrlEvents_EventProvider(object container)
        {
            // The cast throws InvalidCastException if the object does not implement
            // IConnectionPointContainer; nothing is connected until the first add.
            this.m_ConnectionPointContainer = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Finalisation (Dispose).
        /// </summary>
        public void Dispose()
        {
            // Every helper still advised is unadvised and the connection point released.
            try
            {
                if (this.m_ConnectionPoint != null)
                {
                    foreach (_ScPhCtrlEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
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
