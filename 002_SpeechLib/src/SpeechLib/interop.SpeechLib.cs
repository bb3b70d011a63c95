/*
 * Receives the speech voice's COM event callbacks and forwards each one to a .NET delegate. The
 * class implements the voice event interface; each callback checks its own public delegate field
 * and calls it with the same arguments. A callback does nothing when its field is null, so an
 * instance with no delegates set ignores every event.
 */
namespace SpeechLib
{
    /// <summary>
    /// FHidden hides the type from type-library browsers, and ClassInterfaceType.None makes COM see
    /// only the implemented event interface.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.
        TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.
        ClassInterfaceType.None)]
    public sealed class _ISpeechVoiceEvents_SinkHelper : SpeechLib._ISpeechVoiceEvents
    {
        /// <summary>
        /// One delegate per callback of the interface; each callback reads only its own field.
        /// </summary>
        public SpeechLib._ISpeechVoiceEvents_StartStreamEventHandler
            m_StartStreamDelegate;
        public SpeechLib._ISpeechVoiceEvents_EndStreamEventHandler
            m_EndStreamDelegate;
        public SpeechLib._ISpeechVoiceEvents_VoiceChangeEventHandler
            m_VoiceChangeDelegate;
        public SpeechLib._ISpeechVoiceEvents_BookmarkEventHandler
            m_BookmarkDelegate;
        public SpeechLib._ISpeechVoiceEvents_WordEventHandler m_WordDelegate;
        public SpeechLib._ISpeechVoiceEvents_SentenceEventHandler
            m_SentenceDelegate;
        public SpeechLib._ISpeechVoiceEvents_PhonemeEventHandler
            m_PhonemeDelegate;
        public SpeechLib._ISpeechVoiceEvents_VisemeEventHandler m_VisemeDelegate;
        public SpeechLib._ISpeechVoiceEvents_AudioLevelEventHandler
            m_AudioLevelDelegate;
        public SpeechLib._ISpeechVoiceEvents_EnginePrivateEventHandler
            m_EnginePrivateDelegate;
        /// <summary>
        /// Set to zero by the constructor; no method here reads it, so its value matters only to
        /// code that assigns it.
        /// </summary>
        public int m_dwCookie;
        public void StartStream (int param0, object param1)
        {
            if ((this.m_StartStreamDelegate != null))
            {
                 // Returns right after forwarding; when the field is null the event is dropped
                 // without error.
                 this.m_StartStreamDelegate(param0, param1);
                return;
            }
        }
        public void EndStream (int param0, object param1)
        {
            if ((this.m_EndStreamDelegate != null))
            {
                 this.m_EndStreamDelegate(param0, param1);
                return;
            }
        }
        public void VoiceChange (int param0, object param1,
            SpeechLib.SpObjectToken param2)
        {
            if ((this.m_VoiceChangeDelegate != null))
            {
                 this.m_VoiceChangeDelegate(param0, param1, param2);
                return;
            }
        }
        public void Bookmark (int param0, object param1, string param2,
            int param3)
        {
            if ((this.m_BookmarkDelegate != null))
            {
                 this.m_BookmarkDelegate(param0, param1, param2, param3);
                return;
            }
        }
        public void Word (int param0, object param1, int param2, int param3)
        {
            if ((this.m_WordDelegate != null))
            {
                 this.m_WordDelegate(param0, param1, param2, param3);
                return;
            }
        }
        public void Sentence (int param0, object param1, int param2,
            int param3)
        {
            if ((this.m_SentenceDelegate != null))
            {
                 this.m_SentenceDelegate(param0, param1, param2, param3);
                return;
            }
        }
        /// <summary>
        /// Arguments are passed through unchanged, including the two Int16 values and the viseme
        /// feature.
        /// </summary>
        public void Phoneme (int param0, object param1, int param2,
            System.Int16 param3, SpeechLib.SpeechVisemeFeature param4,
            System.Int16 param5)
        {
            if ((this.m_PhonemeDelegate != null))
            {
                 this.m_PhonemeDelegate(param0, param1, param2, param3, param4,
                    param5);
                return;
            }
        }
        public void Viseme (int param0, object param1, int param2,
            SpeechLib.SpeechVisemeType param3,
            SpeechLib.SpeechVisemeFeature param4,
            SpeechLib.SpeechVisemeType param5)
        {
            if ((this.m_VisemeDelegate != null))
            {
                 this.m_VisemeDelegate(param0, param1, param2, param3, param4,
                    param5);
                return;
            }
        }
        public void AudioLevel (int param0, object param1, int param2)
        {
            if ((this.m_AudioLevelDelegate != null))
            {
                 this.m_AudioLevelDelegate(param0, param1, param2);
                return;
            }
        }
        /// <summary>
        /// Here two ints come before the object argument, unlike the other callbacks, matching the
        /// delegate's parameter order.
        /// </summary>
        public void EnginePrivate (int param0, int param1, object param2)
        {
            if ((this.m_EnginePrivateDelegate != null))
            {
                 this.m_EnginePrivateDelegate(param0, param1, param2);
                return;
            }
        }
        /// <summary>
        /// Internal, so only code in this assembly can create sinks. It sets every field to the
        /// same zero and null values a new object already has.
        /// </summary>
        internal _ISpeechVoiceEvents_SinkHelper ()
        {
            this.m_dwCookie = 0;
            this.m_StartStreamDelegate = null;
            this.m_EndStreamDelegate = null;
            this.m_VoiceChangeDelegate = null;
            this.m_BookmarkDelegate = null;
            this.m_WordDelegate = null;
            this.m_SentenceDelegate = null;
            this.m_PhonemeDelegate = null;
            this.m_VisemeDelegate = null;
            this.m_AudioLevelDelegate = null;
            this.m_EnginePrivateDelegate = null;
        }
    }
}
