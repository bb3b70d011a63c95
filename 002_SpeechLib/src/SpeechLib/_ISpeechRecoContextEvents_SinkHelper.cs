/*
 * Receives speech recognition context events through the _ISpeechRecoContextEvents interface and
 * hands each one to a .NET delegate. There is one public delegate field per event method. Each
 * method checks its own field: when it is set, the method calls it with the same arguments in the
 * same order; when it is null, the event passes with no effect. The fields and m_dwCookie are
 * public so that code outside the class can fill them in after construction. The class itself only
 * clears them and reads the delegates.
 */
using System;                      
using System.Runtime.InteropServices;

namespace SpeechLib
{
    /// <summary>
    /// FHidden marks the type as hidden in type library listings. ClassInterfaceType.None means no
    /// class interface is generated, so COM callers reach the object only through
    /// _ISpeechRecoContextEvents. The class is sealed and its constructor internal, so instances
    /// come only from code in this assembly.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _ISpeechRecoContextEvents_SinkHelper : _ISpeechRecoContextEvents
    {
        /// <summary>
        /// Each delegate field is the target for the one event method of the same stem. A helper
        /// with only one field set forwards that one event and drops the other seventeen.
        /// </summary>
        public _ISpeechRecoContextEvents_StartStreamEventHandler m_StartStreamDelegate;
        public _ISpeechRecoContextEvents_EndStreamEventHandler m_EndStreamDelegate;
        public _ISpeechRecoContextEvents_BookmarkEventHandler m_BookmarkDelegate;
        public _ISpeechRecoContextEvents_SoundStartEventHandler m_SoundStartDelegate;
        public _ISpeechRecoContextEvents_SoundEndEventHandler m_SoundEndDelegate;
        public _ISpeechRecoContextEvents_PhraseStartEventHandler m_PhraseStartDelegate;
        public _ISpeechRecoContextEvents_RecognitionEventHandler m_RecognitionDelegate;
        public _ISpeechRecoContextEvents_HypothesisEventHandler m_HypothesisDelegate;
        public _ISpeechRecoContextEvents_PropertyNumberChangeEventHandler m_PropertyNumberChangeDelegate;
        public _ISpeechRecoContextEvents_PropertyStringChangeEventHandler m_PropertyStringChangeDelegate;
        public _ISpeechRecoContextEvents_FalseRecognitionEventHandler m_FalseRecognitionDelegate;
        public _ISpeechRecoContextEvents_InterferenceEventHandler m_InterferenceDelegate;
        public _ISpeechRecoContextEvents_RequestUIEventHandler m_RequestUIDelegate;
        public _ISpeechRecoContextEvents_RecognizerStateChangeEventHandler m_RecognizerStateChangeDelegate;
        public _ISpeechRecoContextEvents_AdaptationEventHandler m_AdaptationDelegate;
        public _ISpeechRecoContextEvents_RecognitionForOtherContextEventHandler m_RecognitionForOtherContextDelegate;
        public _ISpeechRecoContextEvents_AudioLevelEventHandler m_AudioLevelDelegate;
        public _ISpeechRecoContextEvents_EnginePrivateEventHandler m_EnginePrivateDelegate;
        /// <summary>
        /// Holds a registration cookie that starts at 0, and this class never reads it. The voice
        /// event provider in this document uses the same field on its own helper: it stores the
        /// cookie returned by Advise there and later passes it to Unadvise.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Clears every field explicitly, giving the same values the runtime would assign. A new
        /// helper therefore forwards nothing until a caller assigns at least one delegate.
        /// </summary>
        internal _ISpeechRecoContextEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_StartStreamDelegate = null;
            m_EndStreamDelegate = null;
            m_BookmarkDelegate = null;
            m_SoundStartDelegate = null;
            m_SoundEndDelegate = null;
            m_PhraseStartDelegate = null;
            m_RecognitionDelegate = null;
            m_HypothesisDelegate = null;
            m_PropertyNumberChangeDelegate = null;
            m_PropertyStringChangeDelegate = null;
            m_FalseRecognitionDelegate = null;
            m_InterferenceDelegate = null;
            m_RequestUIDelegate = null;
            m_RecognizerStateChangeDelegate = null;
            m_AdaptationDelegate = null;
            m_RecognitionForOtherContextDelegate = null;
            m_AudioLevelDelegate = null;
            m_EnginePrivateDelegate = null;
        }
        /// <summary>
        /// Every event method below follows this pattern. The null check is the only guard, so an
        /// event whose delegate is unset is silently dropped. Any exception thrown by the delegate
        /// propagates out of this method to whoever raised the event.
        /// </summary>
        public void StartStream(int StreamNumber, object StreamPosition)
        {
            if (m_StartStreamDelegate != null)
            {
                m_StartStreamDelegate(StreamNumber, StreamPosition);
                return;
            }
        }

        public void EndStream(int StreamNumber, object StreamPosition, bool StreamReleased)
        {
            if (m_EndStreamDelegate != null)
            {
                // StreamReleased is passed through unchanged; the helper does not interpret any
                // argument.
                m_EndStreamDelegate(StreamNumber, StreamPosition, StreamReleased);
                return;
            }
        }

        public void Bookmark(int StreamNumber, object StreamPosition, object Bookmark, SpeechBookmarkOptions Options)
        {
            if (m_BookmarkDelegate != null)
            {
                m_BookmarkDelegate(StreamNumber, StreamPosition, Bookmark, Options);
                return;
            }
        }

        public void SoundStart(int StreamNumber, object StreamPosition)
        {
            if (m_SoundStartDelegate != null)
            {
                m_SoundStartDelegate(StreamNumber, StreamPosition);
                return;
            }
        }

        public void SoundEnd(int StreamNumber, object StreamPosition)
        {
            if (m_SoundEndDelegate != null)
            {
                m_SoundEndDelegate(StreamNumber, StreamPosition);
                return;
            }
        }

        public void PhraseStart(int StreamNumber, object StreamPosition)
        {
            if (m_PhraseStartDelegate != null)
            {
                m_PhraseStartDelegate(StreamNumber, StreamPosition);
                return;
            }
        }

        /// <summary>
        /// Result is handed to the delegate as the same reference the caller passed in, with no
        /// conversion or check here.
        /// </summary>
        public void Recognition(int StreamNumber, object StreamPosition, SpeechRecognitionType RecognitionType, ISpeechRecoResult Result)
        {
            if (m_RecognitionDelegate != null)
            {
                m_RecognitionDelegate(StreamNumber, StreamPosition, RecognitionType, Result);
                return;
            }
        }

        public void Hypothesis(int StreamNumber, object StreamPosition, ISpeechRecoResult Result)
        {
            if (m_HypothesisDelegate != null)
            {
                m_HypothesisDelegate(StreamNumber, StreamPosition, Result);
                return;
            }
        }

        /// <summary>
        /// Numeric and string property changes arrive on separate methods with separate delegates,
        /// so a listener that wants both must set both fields.
        /// </summary>
        public void PropertyNumberChange(int StreamNumber, object StreamPosition, String PropertyName, int Value)
        {
            if (m_PropertyNumberChangeDelegate != null)
            {
                m_PropertyNumberChangeDelegate(StreamNumber, StreamPosition, PropertyName, Value);
                return;
            }
        }

        public void PropertyStringChange(int StreamNumber, object StreamPosition, String PropertyName, String Value)
        {
            if (m_PropertyStringChangeDelegate != null)
            {
                m_PropertyStringChangeDelegate(StreamNumber, StreamPosition, PropertyName, Value);
                return;
            }
        }

        public void FalseRecognition(int StreamNumber, object StreamPosition, ISpeechRecoResult Result)
        {
            if (m_FalseRecognitionDelegate != null)
            {
                m_FalseRecognitionDelegate(StreamNumber, StreamPosition, Result);
                return;
            }
        }

        public void Interference(int StreamNumber, object StreamPosition, SpeechInterference Interference)
        {
            if (m_InterferenceDelegate != null)
            {
                m_InterferenceDelegate(StreamNumber, StreamPosition, Interference);
                return;
            }
        }

        /// <summary>
        /// UIType is forwarded as is, including when it is null.
        /// </summary>
        public void RequestUI(int StreamNumber, object StreamPosition, String UIType)
        {
            if (m_RequestUIDelegate != null)
            {
                m_RequestUIDelegate(StreamNumber, StreamPosition, UIType);
                return;
            }
        }

        public void RecognizerStateChange(int StreamNumber, object StreamPosition, SpeechRecognizerState NewState)
        {
            if (m_RecognizerStateChangeDelegate != null)
            {
                m_RecognizerStateChangeDelegate(StreamNumber, StreamPosition, NewState);
                return;
            }
        }

        public void Adaptation(int StreamNumber, object StreamPosition)
        {
            if (m_AdaptationDelegate != null)
            {
                m_AdaptationDelegate(StreamNumber, StreamPosition);
                return;
            }
        }

        public void RecognitionForOtherContext(int StreamNumber, object StreamPosition)
        {
            if (m_RecognitionForOtherContextDelegate != null)
            {
                m_RecognitionForOtherContextDelegate(StreamNumber, StreamPosition);
                return;
            }
        }

        /// <summary>
        /// The AudioLevel parameter shadows the method name inside the body; it is the int value
        /// forwarded to the delegate.
        /// </summary>
        public void AudioLevel(int StreamNumber, object StreamPosition, int AudioLevel)
        {
            if (m_AudioLevelDelegate != null)
            {
                m_AudioLevelDelegate(StreamNumber, StreamPosition, AudioLevel);
                return;
            }
        }

        /// <summary>
        /// EnginePrivateData is typed object, so the delegate receives whatever the source
        /// supplies, with no cast or check here.
        /// </summary>
        public void EnginePrivate(int StreamNumber, object StreamPosition, object EnginePrivateData)
        {
            if (m_EnginePrivateDelegate != null)
            {
                m_EnginePrivateDelegate(StreamNumber, StreamPosition, EnginePrivateData);
                return;
            }
        }
    }
}
