/*
 * Bridges the speech engine's recognition-context events to .NET delegates through a COM
 * connection point. Each add_ method takes an object lock, finds the connection point on first use
 * through Init, creates a new sink helper, registers it with Advise, and keeps the returned cookie
 * together with the one delegate it carries. Each remove_ method searches the shared helper list
 * for the first helper whose delegate for that event equals the one given, unregisters it with
 * Unadvise, and drops it from the list. When the last helper of any event kind is removed, the
 * connection point is released and both fields are cleared, so the next add calls Init again. All
 * event kinds share one connection point and one helper list, and each subscription costs its own
 * Advise call.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;
namespace SpeechLib
{
	internal sealed partial class _ISpeechRecoContextEvents_EventProvider : _ISpeechRecoContextEvents_Event, IDisposable
	{
		/// <summary>
		/// Set once by the constructor from the object passed in and never changed. Init asks it
		/// for the connection point each time the connection has been torn down and is needed
		/// again.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Holds one sink helper per live subscription, across all event kinds. It is null before
		/// the first add and again after the last remove, and non-null exactly while
		/// m_ConnectionPoint is non-null. Every read and write happens under the lock on this
		/// instance.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// The connection point for the event interface, or null while nothing is subscribed. Every
		/// add tests it to decide whether Init must run first, and the final remove releases the
		/// runtime wrapper and sets it back to null.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Subscribes one StartStream handler. The trace is the same for every add_ method below:
		/// take the lock, run Init if there is no connection, then Advise a fresh helper and record
		/// it. Calling add twice with the same delegate creates two helpers and two cookies, and
		/// each one needs its own remove.
		/// </summary>
		public void add_StartStream(_ISpeechRecoContextEvents_StartStreamEventHandler param0)
		{
			// All add_ and remove_ methods lock on this same instance. Subscribing and
			// unsubscribing are therefore serialized, and m_ConnectionPoint and the list are
			// always seen together in the same state.
			Monitor.Enter(this);
			try
			{
				// A null connection point means either that nothing has been subscribed yet or
				// that the last remove tore the connection down. Either way Init rebuilds the
				// connection point and an empty list.
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				// Each subscription gets its own helper. Only the delegate field for this event is
				// set on it, and that is how the remove methods tell which event a helper belongs
				// to.
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				// Registers the helper as an event sink with the engine and returns the cookie
				// that identifies the registration. If Advise throws, the helper is never stored
				// and the lock is still released by the finally block.
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				// The cookie is kept on the helper because Unadvise in the matching remove needs
				// it to end this exact registration.
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_StartStreamDelegate = param0;
				// Added only after Advise has succeeded, so every entry in the list has a valid
				// cookie.
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes one StartStream handler. The same steps apply to every remove_ method
		/// below. Example: after add_StartStream(a) and add_Recognition(b) the list holds two
		/// helpers. remove_StartStream(a) sees count 2, matches at index 0, unadvises it and keeps
		/// the connection open. A later remove_Recognition(b) sees count 1, so it also releases the
		/// connection.
		/// </summary>
		public void remove_StartStream(_ISpeechRecoContextEvents_StartStreamEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				// The list is null when nothing has been subscribed, or after the last handler was
				// removed. The method then returns without touching the connection point.
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				// The count is read before any removal. The loop uses it as its bound, and later
				// it is used to detect that the helper being removed is the last one.
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				// The list can exist but be empty if Init ran and the following Advise threw. With
				// no helpers there is nothing to match, so the method returns.
				if (0 >= count)
				{
					return;
				}
				// A linear scan that stops at the first match or after count entries. Only one
				// helper is removed per call, even if the same delegate was added more than once.
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					// The null check skips helpers that belong to other events, since their
					// StartStream field was never set. Equals on delegates compares the target and
					// the method, so an equal delegate made separately still matches. A null
					// argument never matches and nothing happens.
					if (sinkHelper.m_StartStreamDelegate != null && sinkHelper.m_StartStreamDelegate.Equals(param0))
					{
						// The entry is removed before Unadvise. If Unadvise throws, the helper is
						// already gone from the list, and the lock is still released.
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						// Because count was read before RemoveAt, a value of 1 here means the list
						// is now empty, whatever event kinds it held before.
						if (count <= 1)
						{
							// Releases the runtime wrapper for the connection point. Both fields
							// are then nulled so that later removes return early and the next add
							// calls Init.
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						// Leaving after the first match means duplicates stay registered until
						// they are removed with their own calls.
						break;
					}
					index++;
					// The loop has reached the end without a match. The handler was not
					// subscribed, and the method returns without changing anything.
					if (index >= count)
					{
						break;
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes an EndStream handler by the same lock, Init and Advise sequence. The helper
		/// carries only its EndStream delegate field.
		/// </summary>
		public void add_EndStream(_ISpeechRecoContextEvents_EndStreamEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_EndStreamDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first helper whose EndStream delegate equals the argument. The connection is
		/// released only if that helper was the last one of any kind.
		/// </summary>
		public void remove_EndStream(_ISpeechRecoContextEvents_EndStreamEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_EndStreamDelegate != null && sinkHelper.m_EndStreamDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a Bookmark handler. Like every add_ here, it makes a separate Advise call, so
		/// N handlers mean N sinks registered with the engine.
		/// </summary>
		public void add_Bookmark(_ISpeechRecoContextEvents_BookmarkEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_BookmarkDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes a Bookmark handler. Helpers created for other events have a null Bookmark
		/// field and are skipped by the null check.
		/// </summary>
		public void remove_Bookmark(_ISpeechRecoContextEvents_BookmarkEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_BookmarkDelegate != null && sinkHelper.m_BookmarkDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a SoundStart handler. The cookie is stored before the delegate, and the
		/// helper joins the list only after both are set.
		/// </summary>
		public void add_SoundStart(_ISpeechRecoContextEvents_SoundStartEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_SoundStartDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one SoundStart subscription. With an unknown or null delegate the scan runs to
		/// count and exits without any change.
		/// </summary>
		public void remove_SoundStart(_ISpeechRecoContextEvents_SoundStartEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_SoundStartDelegate != null && sinkHelper.m_SoundStartDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a SoundEnd handler. If no connection is active, this call also creates the
		/// connection point and the list through Init.
		/// </summary>
		public void add_SoundEnd(_ISpeechRecoContextEvents_SoundEndEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_SoundEndDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes a SoundEnd handler. Its cookie is passed to Unadvise so that only that one
		/// sink is detached from the engine.
		/// </summary>
		public void remove_SoundEnd(_ISpeechRecoContextEvents_SoundEndEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_SoundEndDelegate != null && sinkHelper.m_SoundEndDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a PhraseStart handler, storing the Advise cookie on a new helper that holds
		/// only this delegate.
		/// </summary>
		public void add_PhraseStart(_ISpeechRecoContextEvents_PhraseStartEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_PhraseStartDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first matching PhraseStart helper. For example, a list of three helpers
		/// gives count 3, so the connection stays open afterwards.
		/// </summary>
		public void remove_PhraseStart(_ISpeechRecoContextEvents_PhraseStartEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_PhraseStartDelegate != null && sinkHelper.m_PhraseStartDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a Recognition handler with a dedicated sink helper and its own connection
		/// cookie.
		/// </summary>
		public void add_Recognition(_ISpeechRecoContextEvents_RecognitionEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_RecognitionDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes a Recognition handler. If it was the only remaining helper, the connection
		/// point is also released and both fields are reset.
		/// </summary>
		public void remove_Recognition(_ISpeechRecoContextEvents_RecognitionEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_RecognitionDelegate != null && sinkHelper.m_RecognitionDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a Hypothesis handler through the same serialized add sequence.
		/// </summary>
		public void add_Hypothesis(_ISpeechRecoContextEvents_HypothesisEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_HypothesisDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one Hypothesis subscription, matching by delegate equality rather than by
		/// reference identity.
		/// </summary>
		public void remove_Hypothesis(_ISpeechRecoContextEvents_HypothesisEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_HypothesisDelegate != null && sinkHelper.m_HypothesisDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a PropertyNumberChange handler. Init runs only when m_ConnectionPoint is null
		/// at the moment the lock is held.
		/// </summary>
		public void add_PropertyNumberChange(_ISpeechRecoContextEvents_PropertyNumberChangeEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_PropertyNumberChangeDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes a PropertyNumberChange handler. It does nothing if the list is null or
		/// empty.
		/// </summary>
		public void remove_PropertyNumberChange(_ISpeechRecoContextEvents_PropertyNumberChangeEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_PropertyNumberChangeDelegate != null && sinkHelper.m_PropertyNumberChangeDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a PropertyStringChange handler. Adding the same delegate twice creates two
		/// independent registrations.
		/// </summary>
		public void add_PropertyStringChange(_ISpeechRecoContextEvents_PropertyStringChangeEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_PropertyStringChangeDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first matching PropertyStringChange helper only. Any duplicate needs another
		/// remove call.
		/// </summary>
		public void remove_PropertyStringChange(_ISpeechRecoContextEvents_PropertyStringChangeEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_PropertyStringChangeDelegate != null && sinkHelper.m_PropertyStringChangeDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a FalseRecognition handler with its own Advise cookie.
		/// </summary>
		public void add_FalseRecognition(_ISpeechRecoContextEvents_FalseRecognitionEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_FalseRecognitionDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes a FalseRecognition handler and tears down the connection when the list
		/// becomes empty.
		/// </summary>
		public void remove_FalseRecognition(_ISpeechRecoContextEvents_FalseRecognitionEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_FalseRecognitionDelegate != null && sinkHelper.m_FalseRecognitionDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes an Interference handler by the same add sequence as the other events.
		/// </summary>
		public void add_Interference(_ISpeechRecoContextEvents_InterferenceEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_InterferenceDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one Interference subscription. Helpers for other events are left in place.
		/// </summary>
		public void remove_Interference(_ISpeechRecoContextEvents_InterferenceEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_InterferenceDelegate != null && sinkHelper.m_InterferenceDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a RequestUI handler. The lock keeps this step from interleaving with a
		/// concurrent remove that might release the connection point.
		/// </summary>
		public void add_RequestUI(_ISpeechRecoContextEvents_RequestUIEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_RequestUIDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes a RequestUI handler. Because the lock is held, no add can see a
		/// half-cleared state.
		/// </summary>
		public void remove_RequestUI(_ISpeechRecoContextEvents_RequestUIEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_RequestUIDelegate != null && sinkHelper.m_RequestUIDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a RecognizerStateChange handler, creating the connection first if it was
		/// released.
		/// </summary>
		public void add_RecognizerStateChange(_ISpeechRecoContextEvents_RecognizerStateChangeEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_RecognizerStateChangeDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first matching RecognizerStateChange helper and its engine registration.
		/// </summary>
		public void remove_RecognizerStateChange(_ISpeechRecoContextEvents_RecognizerStateChangeEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_RecognizerStateChangeDelegate != null && sinkHelper.m_RecognizerStateChangeDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes an Adaptation handler through its own helper and cookie.
		/// </summary>
		public void add_Adaptation(_ISpeechRecoContextEvents_AdaptationEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_AdaptationDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes an Adaptation handler. The connection is released only when count was 1
		/// before removal.
		/// </summary>
		public void remove_Adaptation(_ISpeechRecoContextEvents_AdaptationEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_AdaptationDelegate != null && sinkHelper.m_AdaptationDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a RecognitionForOtherContext handler by the same add sequence.
		/// </summary>
		public void add_RecognitionForOtherContext(_ISpeechRecoContextEvents_RecognitionForOtherContextEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_RecognitionForOtherContextDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one RecognitionForOtherContext subscription, if a matching delegate is present.
		/// </summary>
		public void remove_RecognitionForOtherContext(_ISpeechRecoContextEvents_RecognitionForOtherContextEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_RecognitionForOtherContextDelegate != null && sinkHelper.m_RecognitionForOtherContextDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes an AudioLevel handler. Each subscription is a separate sink on the engine's
		/// connection point.
		/// </summary>
		public void add_AudioLevel(_ISpeechRecoContextEvents_AudioLevelEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_AudioLevelDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes an AudioLevel handler, unadvising its cookie and releasing the connection
		/// if no helpers remain.
		/// </summary>
		public void remove_AudioLevel(_ISpeechRecoContextEvents_AudioLevelEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_AudioLevelDelegate != null && sinkHelper.m_AudioLevelDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes an EnginePrivate handler by the same add sequence.
		/// </summary>
		public void add_EnginePrivate(_ISpeechRecoContextEvents_EnginePrivateEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_ISpeechRecoContextEvents_SinkHelper sinkHelper = new _ISpeechRecoContextEvents_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_EnginePrivateDelegate = param0;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first matching EnginePrivate helper, the last of the remove methods that
		/// share the one list.
		/// </summary>
		public void remove_EnginePrivate(_ISpeechRecoContextEvents_EnginePrivateEventHandler param0)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 >= count)
				{
					return;
				}
				while (true)
				{
					_ISpeechRecoContextEvents_SinkHelper sinkHelper = (_ISpeechRecoContextEvents_SinkHelper)m_aEventSinkHelpers[index];
					if (sinkHelper.m_EnginePrivateDelegate != null && sinkHelper.m_EnginePrivateDelegate.Equals(param0))
					{
						m_aEventSinkHelpers.RemoveAt(index);
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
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
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Called only from add_ methods while the lock is held and m_ConnectionPoint is null. It
		/// replaces any previous list with a new empty one.
		/// </summary>
		private void Init()
		{
			// The interface ID of the event interface, given as its raw 16 bytes.
			// FindConnectionPoint uses it to select the matching outgoing interface.
			Guid riid = new Guid(new byte[16]
			{
				66, 203, 143, 123, 157, 14, 0, 79, 160, 72,
				123, 4, 214, 23, 157, 61
			});
			// A failing COM result surfaces as an exception. In that case neither field is
			// assigned, so the next add tries Init again.
			m_ConnectionPointContainer.FindConnectionPoint(ref riid, out var ppCP);
			m_ConnectionPoint = ppCP;
			// Created only after the connection point is obtained, which keeps the list and the
			// connection point non-null together.
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Only stores the container. No connection point is looked up until the first handler is
		/// added.
		/// </summary>
		public _ISpeechRecoContextEvents_EventProvider(object param0)
		{
			// The cast requires the object to support IConnectionPointContainer, and it throws
			// InvalidCastException if it does not.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)param0;
		}

		/// <summary>
		/// Runs the finalization logic directly and then tells the garbage collector to skip
		/// finalizing this object, so that logic does not run a second time.
		/// </summary>
		public void Dispose()
		{
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
}
