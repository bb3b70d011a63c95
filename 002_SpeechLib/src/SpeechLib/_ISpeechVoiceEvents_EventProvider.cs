/*
 * Exposes the COM connection-point events of a voice object as ten .NET events, keeping one sink
 * helper per subscription. The constructor only stores the object as an IConnectionPointContainer.
 * An add on any event calls Init whenever no connection point is held; Init looks the connection
 * point up and creates the helper list. Each add builds a new _ISpeechVoiceEvents_SinkHelper,
 * registers it with Advise, records the cookie and sets exactly one delegate field on it. Each
 * remove finds the first helper whose matching field equals the handler and unregisters it with
 * Unadvise. If that helper was the last one, remove also releases the connection point and nulls
 * both fields, so a later add starts over. All add and remove bodies lock on the instance, so they
 * run one at a time.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace SpeechLib
{
    internal sealed partial class _ISpeechVoiceEvents_EventProvider : _ISpeechVoiceEvents_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and never cleared. Init reads it each time the connection
        /// point has to be found again.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Called only from the add accessors, while the lock is held and only when
        /// m_ConnectionPoint is null. It asks the container for the connection point of one event
        /// interface, stores it, and replaces the helper list with an empty one. A failing lookup
        /// surfaces as an exception through the add accessor before the assignment, so
        /// m_ConnectionPoint stays null and the next add tries again.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pCP;
            // FindConnectionPoint takes the interface ID by ref, so it is held in a local variable
            // rather than passed inline.
            Guid tmpGuid = new Guid(new byte[] { 209, 172, 114, 163, 239, 59, 189, 75, 143, 251, 203, 62, 43, 65, 106, 248 });
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpGuid, out pCP);
            m_ConnectionPoint = pCP;

            // The helper list is an untyped ArrayList shared by all ten events. The remove
            // accessors cast each entry back to _ISpeechVoiceEvents_SinkHelper.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
            return;
        }

        /// <summary>
        /// StartStream is the model for all ten events. The only differences between them are the
        /// event type, the delegate field set in add and the field compared in remove.
        /// </summary>
        public event _ISpeechVoiceEvents_StartStreamEventHandler StartStream
        {
            add
            {
                // Locking on the instance makes Init, Advise and the list update atomic against
                // every other add and remove, since all of them take this same lock.
                lock (this)
                {
                    // Lazy setup: the connection point is looked up on the first subscription, and
                    // again after the last handler of any event has been removed.
                    if (m_ConnectionPoint == null)
                        Init();

                    // A new helper is made for every subscription, even for a handler that is
                    // already added. Two adds of one delegate create two helpers and two Advise
                    // registrations.
                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    // Advise runs before the cookie and delegate are stored. If it throws, the
                    // helper is never added to the list, so there is nothing to undo.
                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_StartStreamDelegate = value;
                    // The list is the only record of the cookie, and remove needs it to call
                    // Unadvise for this exact registration.
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            // Removing a handler that was never added, or removing after all handlers are gone,
            // does nothing.
            remove
            {
                lock (this)
                {
                    // Null here means no add has completed Init, or the last helper was removed
                    // and everything was released.
                    if (m_aEventSinkHelpers == null)
                        return;

                    // cnt is taken before any removal, so it counts the helpers of all ten events
                    // together. The loop breaks right after RemoveAt, so the shrinking list never
                    // shifts an index the loop still uses.
                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Delegate.Equals matches on target and method, so passing a fresh
                        // delegate over the same method and object finds the helper. The null test
                        // skips helpers that hold no delegate for this event.
                        if (sinkHelper.m_StartStreamDelegate != null && sinkHelper.m_StartStreamDelegate.Equals(value))
                        {
                            // Only the first match is removed, so a handler added twice needs two
                            // removes to end both registrations.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            // cnt == 1 means the helper just removed was the only one across all
                            // events. Example: with one StartStream and one Word handler, cnt is 2
                            // when StartStream is removed, so the connection point stays. Removing
                            // Word next sees cnt 1 and releases it.
                            if (cnt == 1)
                            {
                                // ReleaseComObject drops the runtime wrapper's reference to the
                                // connection point. Nulling both fields afterwards makes the next
                                // add run Init again.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        /// <summary>
        /// EndStream follows the StartStream pattern, with m_EndStreamDelegate in both accessors.
        /// </summary>
        public event _ISpeechVoiceEvents_EndStreamEventHandler EndStream
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_EndStreamDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_EndStreamDelegate != null && sinkHelper.m_EndStreamDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        /// <summary>
        /// VoiceChange follows the same pattern with m_VoiceChangeDelegate.
        /// </summary>
        public event _ISpeechVoiceEvents_VoiceChangeEventHandler VoiceChange
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_VoiceChangeDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_VoiceChangeDelegate != null && sinkHelper.m_VoiceChangeDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        public event _ISpeechVoiceEvents_BookmarkEventHandler Bookmark
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_BookmarkDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_BookmarkDelegate != null && sinkHelper.m_BookmarkDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        /// <summary>
        /// Word follows the same pattern with m_WordDelegate.
        /// </summary>
        public event _ISpeechVoiceEvents_WordEventHandler Word
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_WordDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_WordDelegate != null && sinkHelper.m_WordDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        public event _ISpeechVoiceEvents_SentenceEventHandler Sentence
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_SentenceDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_SentenceDelegate != null && sinkHelper.m_SentenceDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        public event _ISpeechVoiceEvents_PhonemeEventHandler Phoneme
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_PhonemeDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_PhonemeDelegate != null && sinkHelper.m_PhonemeDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        public event _ISpeechVoiceEvents_VisemeEventHandler Viseme
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_VisemeDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_VisemeDelegate != null && sinkHelper.m_VisemeDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        public event _ISpeechVoiceEvents_AudioLevelEventHandler AudioLevel
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_AudioLevelDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_AudioLevelDelegate != null && sinkHelper.m_AudioLevelDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        /// <summary>
        /// EnginePrivate, like every other event, shares the lock, the helper list and the
        /// connection point.
        /// </summary>
        public event _ISpeechVoiceEvents_EnginePrivateEventHandler EnginePrivate
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();

                    _ISpeechVoiceEvents_SinkHelper sinkHelper = new _ISpeechVoiceEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_EnginePrivateDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);
                }
                return;
            }

            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;

                    int cnt = m_aEventSinkHelpers.Count, index = 0;

                    for (; index < cnt; index++)
                    {
                        _ISpeechVoiceEvents_SinkHelper sinkHelper = (_ISpeechVoiceEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (sinkHelper.m_EnginePrivateDelegate != null && sinkHelper.m_EnginePrivateDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            if (cnt == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }

        /// <summary>
        /// Null before the first add and after the last remove. The add accessors treat null as the
        /// signal to call Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Holds every advised helper for all events, mixed, in subscription order. Init creates
        /// it, and the final remove clears it together with the connection point.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Only casts and stores the source object; no COM call is made until the first event
        /// subscription. A source that is not an IConnectionPointContainer fails here with an
        /// InvalidCastException.
        /// </summary>
        public _ISpeechVoiceEvents_EventProvider(Object obj) { this.m_ConnectionPointContainer = (IConnectionPointContainer)obj; }
        /// <summary>
        /// Looks up the non-public instance Finalize method by reflection and invokes it directly.
        /// It then calls GC.SuppressFinalize so the runtime does not run the finalizer again later.
        /// </summary>
        public void Dispose() { GetType().GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null); GC.SuppressFinalize(this); }
    }
}
