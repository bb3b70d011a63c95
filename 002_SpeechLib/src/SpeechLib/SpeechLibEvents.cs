/*
 * Declares the speech library's two COM event sources, one for a speaking voice and one for a
 * recognition context. Each is described by a dispatch source interface, a delegate per event and
 * an _Event interface that lists .NET events of those delegate types. A handler added through an
 * _Event interface goes to the provider named in that interface's ComEventInterface attribute.
 * When the server calls the source method with the matching DispId, the handler receives the same
 * arguments in the same order. The enums and the empty interfaces type those arguments, and the
 * providers' finalizers unadvise the remaining sinks and release the connection point.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

/*
 * The speech voice's and recognition context's event source interfaces, their handler delegates
 * and _Event interfaces, with the types their events carry. These describe COM servers; the event
 * providers bridge their events to .NET handlers.
 */
namespace SpeechLib
{
    /// <summary>
    /// The Guid identifies this source interface to COM and has to equal the server's interface id.
    /// Incoming calls are matched to methods by DispId, so the numbers 1 to 10 decide which event a
    /// call becomes, whatever the methods are named.
    /// </summary>
    [ComImport, Guid("A372ACD1-3BEF-4BBD-8FFB-CB3E2B416AF8"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _ISpeechVoiceEvents
    {
        /// <summary>
        /// The second argument of each voice event except EnginePrivate is typed object. The tests
        /// pass null there.
        /// </summary>
        [DispId(1)]
        void StartStream(int param0, object param1);
        [DispId(2)]
        void EndStream(int param0, object param1);
        /// <summary>
        /// param2 arrives as SpObjectToken, which declares no members here, so a handler can keep
        /// or pass on the token but cannot call anything on it through this type.
        /// </summary>
        [DispId(3)]
        void VoiceChange(int param0, object param1, SpeechLib.SpObjectToken param2);
        [DispId(4)]
        void Bookmark(int param0, object param1, string param2, int param3);
        [DispId(5)]
        void Word(int param0, object param1, int param2, int param3);
        [DispId(6)]
        void Sentence(int param0, object param1, int param2, int param3);
        /// <summary>
        /// The two Int16 values sit on either side of a SpeechVisemeFeature. Swapping their order
        /// in this signature, or in the delegate, would hand each value to the wrong parameter.
        /// </summary>
        [DispId(7)]
        void Phoneme(int param0, object param1, int param2, System.Int16 param3, SpeechLib.SpeechVisemeFeature param4, System.Int16 param5);
        /// <summary>
        /// Two SpeechVisemeType values frame the feature argument. Each must fall within the enum's
        /// 22 values, 0 to 21, to map to a named member.
        /// </summary>
        [DispId(8)]
        void Viseme(int param0, object param1, int param2, SpeechLib.SpeechVisemeType param3, SpeechLib.SpeechVisemeFeature param4, SpeechLib.SpeechVisemeType param5);
        [DispId(9)]
        void AudioLevel(int param0, object param1, int param2);
        /// <summary>
        /// Unlike its siblings, the second parameter here is an int and the object comes third.
        /// </summary>
        [DispId(10)]
        void EnginePrivate(int param0, int param1, object param2);
    }

    /// <summary>
    /// Each delegate repeats its source method's parameters in the same order and with the same
    /// types. A change to one signature needs the same change to the other, or the two stop
    /// matching. The tests raise Word with 1, null, 4, 5, and the handler reads 1, 4 and 5 from
    /// param0, param2 and param3.
    /// </summary>
    public delegate void _ISpeechVoiceEvents_StartStreamEventHandler(int param0, object param1);
    public delegate void _ISpeechVoiceEvents_EndStreamEventHandler(int param0, object param1);
    public delegate void _ISpeechVoiceEvents_VoiceChangeEventHandler(int param0, object param1, SpeechLib.SpObjectToken param2);
    public delegate void _ISpeechVoiceEvents_BookmarkEventHandler(int param0, object param1, string param2, int param3);
    public delegate void _ISpeechVoiceEvents_WordEventHandler(int param0, object param1, int param2, int param3);
    public delegate void _ISpeechVoiceEvents_SentenceEventHandler(int param0, object param1, int param2, int param3);
    public delegate void _ISpeechVoiceEvents_PhonemeEventHandler(int param0, object param1, int param2, System.Int16 param3, SpeechLib.SpeechVisemeFeature param4, System.Int16 param5);
    public delegate void _ISpeechVoiceEvents_VisemeEventHandler(int param0, object param1, int param2, SpeechLib.SpeechVisemeType param3, SpeechLib.SpeechVisemeFeature param4, SpeechLib.SpeechVisemeType param5);
    public delegate void _ISpeechVoiceEvents_AudioLevelEventHandler(int param0, object param1, int param2);
    public delegate void _ISpeechVoiceEvents_EnginePrivateEventHandler(int param0, int param1, object param2);

    /// <summary>
    /// Events added here go to _ISpeechVoiceEvents_EventProvider, which this attribute names, and
    /// not to the voice object itself.
    /// </summary>
    [ComEventInterface(typeof(_ISpeechVoiceEvents), typeof(_ISpeechVoiceEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _ISpeechVoiceEvents_Event
    {
        /// <summary>
        /// Each event's name matches its source method and its delegate type matches that method's
        /// signature. Handlers are bound to source methods by these names.
        /// </summary>
        event _ISpeechVoiceEvents_StartStreamEventHandler StartStream;
        event _ISpeechVoiceEvents_EndStreamEventHandler EndStream;
        event _ISpeechVoiceEvents_VoiceChangeEventHandler VoiceChange;
        event _ISpeechVoiceEvents_BookmarkEventHandler Bookmark;
        event _ISpeechVoiceEvents_WordEventHandler Word;
        event _ISpeechVoiceEvents_SentenceEventHandler Sentence;
        event _ISpeechVoiceEvents_PhonemeEventHandler Phoneme;
        event _ISpeechVoiceEvents_VisemeEventHandler Viseme;
        event _ISpeechVoiceEvents_AudioLevelEventHandler AudioLevel;
        event _ISpeechVoiceEvents_EnginePrivateEventHandler EnginePrivate;
    }

    /// <summary>
    /// A second dispatch source, with its own interface id, for recognition contexts. Its 18
    /// methods carry DispIds 1 to 18 with no gaps.
    /// </summary>
    [ComImport, Guid("7B8FCB42-0E9D-4F00-A048-7B04D6179D3D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _ISpeechRecoContextEvents
    {
        [DispId(1)]
        void StartStream(int StreamNumber, object StreamPosition);
        /// <summary>
        /// EndStream alone among the stream events adds a bool after the position.
        /// </summary>
        [DispId(2)]
        void EndStream(int StreamNumber, object StreamPosition, bool StreamReleased);
        /// <summary>
        /// The bookmark itself comes as an untyped object, followed by a SpeechBookmarkOptions
        /// value of 0 or 1.
        /// </summary>
        [DispId(3)]
        void Bookmark(int StreamNumber, object StreamPosition, object Bookmark, SpeechBookmarkOptions Options);
        [DispId(4)]
        void SoundStart(int StreamNumber, object StreamPosition);
        [DispId(5)]
        void SoundEnd(int StreamNumber, object StreamPosition);
        [DispId(6)]
        void PhraseStart(int StreamNumber, object StreamPosition);
        /// <summary>
        /// Recognition carries the recognition type before the result, while Hypothesis and
        /// FalseRecognition carry only the result. The tests raise Recognition with type
        /// SRTEmulated (2) and a null result.
        /// </summary>
        [DispId(7)]
        void Recognition(int StreamNumber, object StreamPosition, SpeechRecognitionType RecognitionType, ISpeechRecoResult Result);
        [DispId(8)]
        void Hypothesis(int StreamNumber, object StreamPosition, ISpeechRecoResult Result);
        /// <summary>
        /// The property events come as a pair that differ only in the type of Value: an int here
        /// and a string in PropertyStringChange.
        /// </summary>
        [DispId(9)]
        void PropertyNumberChange(int StreamNumber, object StreamPosition, String PropertyName, int Value);
        [DispId(10)]
        void PropertyStringChange(int StreamNumber, object StreamPosition, String PropertyName, String Value);
        [DispId(11)]
        void FalseRecognition(int StreamNumber, object StreamPosition, ISpeechRecoResult Result);
        [DispId(12)]
        void Interference(int StreamNumber, object StreamPosition, SpeechInterference Interference);
        [DispId(13)]
        void RequestUI(int StreamNumber, object StreamPosition, String UIType);
        [DispId(14)]
        void RecognizerStateChange(int StreamNumber, object StreamPosition, SpeechRecognizerState NewState);
        [DispId(15)]
        void Adaptation(int StreamNumber, object StreamPosition);
        [DispId(16)]
        void RecognitionForOtherContext(int StreamNumber, object StreamPosition);
        /// <summary>
        /// The AudioLevel parameter shares its name with the method; only its position, third,
        /// matters to the call.
        /// </summary>
        [DispId(17)]
        void AudioLevel(int StreamNumber, object StreamPosition, int AudioLevel);
        [DispId(18)]
        void EnginePrivate(int StreamNumber, object StreamPosition, object EnginePrivateData);
    }

    /// <summary>
    /// These delegates copy the recognition source methods' parameter names and types in order, so
    /// a handler sees the same argument list the server passed.
    /// </summary>
    public delegate void _ISpeechRecoContextEvents_StartStreamEventHandler(int StreamNumber, object StreamPosition);
    public delegate void _ISpeechRecoContextEvents_EndStreamEventHandler(int StreamNumber, object StreamPosition, bool StreamReleased);
    public delegate void _ISpeechRecoContextEvents_BookmarkEventHandler(int StreamNumber, object StreamPosition, object Bookmark, SpeechBookmarkOptions Options);
    public delegate void _ISpeechRecoContextEvents_SoundStartEventHandler(int StreamNumber, object StreamPosition);
    public delegate void _ISpeechRecoContextEvents_SoundEndEventHandler(int StreamNumber, object StreamPosition);
    public delegate void _ISpeechRecoContextEvents_PhraseStartEventHandler(int StreamNumber, object StreamPosition);
    public delegate void _ISpeechRecoContextEvents_RecognitionEventHandler(int StreamNumber, object StreamPosition, SpeechRecognitionType RecognitionType, ISpeechRecoResult Result);
    public delegate void _ISpeechRecoContextEvents_HypothesisEventHandler(int StreamNumber, object StreamPosition, ISpeechRecoResult Result);
    public delegate void _ISpeechRecoContextEvents_PropertyNumberChangeEventHandler(int StreamNumber, object StreamPosition, String PropertyName, int Value);
    public delegate void _ISpeechRecoContextEvents_PropertyStringChangeEventHandler(int StreamNumber, object StreamPosition, String PropertyName, String Value);
    public delegate void _ISpeechRecoContextEvents_FalseRecognitionEventHandler(int StreamNumber, object StreamPosition, ISpeechRecoResult Result);
    public delegate void _ISpeechRecoContextEvents_InterferenceEventHandler(int StreamNumber, object StreamPosition, SpeechInterference Interference);
    public delegate void _ISpeechRecoContextEvents_RequestUIEventHandler(int StreamNumber, object StreamPosition, String UIType);
    public delegate void _ISpeechRecoContextEvents_RecognizerStateChangeEventHandler(int StreamNumber, object StreamPosition, SpeechRecognizerState NewState);
    public delegate void _ISpeechRecoContextEvents_AdaptationEventHandler(int StreamNumber, object StreamPosition);
    public delegate void _ISpeechRecoContextEvents_RecognitionForOtherContextEventHandler(int StreamNumber, object StreamPosition);
    public delegate void _ISpeechRecoContextEvents_AudioLevelEventHandler(int StreamNumber, object StreamPosition, int AudioLevel);
    public delegate void _ISpeechRecoContextEvents_EnginePrivateEventHandler(int StreamNumber, object StreamPosition, object EnginePrivateData);

    /// <summary>
    /// Recognition events route to _ISpeechRecoContextEvents_EventProvider, whose explicit
    /// accessors below forward each add and remove.
    /// </summary>
    [ComEventInterface(typeof(_ISpeechRecoContextEvents), typeof(_ISpeechRecoContextEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _ISpeechRecoContextEvents_Event
    {
        event _ISpeechRecoContextEvents_StartStreamEventHandler StartStream;
        event _ISpeechRecoContextEvents_EndStreamEventHandler EndStream;
        event _ISpeechRecoContextEvents_BookmarkEventHandler Bookmark;
        event _ISpeechRecoContextEvents_SoundStartEventHandler SoundStart;
        event _ISpeechRecoContextEvents_SoundEndEventHandler SoundEnd;
        event _ISpeechRecoContextEvents_PhraseStartEventHandler PhraseStart;
        event _ISpeechRecoContextEvents_RecognitionEventHandler Recognition;
        event _ISpeechRecoContextEvents_HypothesisEventHandler Hypothesis;
        event _ISpeechRecoContextEvents_PropertyNumberChangeEventHandler PropertyNumberChange;
        event _ISpeechRecoContextEvents_PropertyStringChangeEventHandler PropertyStringChange;
        event _ISpeechRecoContextEvents_FalseRecognitionEventHandler FalseRecognition;
        event _ISpeechRecoContextEvents_InterferenceEventHandler Interference;
        event _ISpeechRecoContextEvents_RequestUIEventHandler RequestUI;
        event _ISpeechRecoContextEvents_RecognizerStateChangeEventHandler RecognizerStateChange;
        event _ISpeechRecoContextEvents_AdaptationEventHandler Adaptation;
        event _ISpeechRecoContextEvents_RecognitionForOtherContextEventHandler RecognitionForOtherContext;
        event _ISpeechRecoContextEvents_AudioLevelEventHandler AudioLevel;
        event _ISpeechRecoContextEvents_EnginePrivateEventHandler EnginePrivate;
    }

    /// <summary>
    /// Declared without members, SpObjectToken serves only to type the VoiceChange argument.
    /// </summary>
    public interface SpObjectToken
    {
    }

    /// <summary>
    /// Declared without members. Recognition, Hypothesis and FalseRecognition hand it over, and the
    /// tests pass null for it.
    /// </summary>
    public interface ISpeechRecoResult
    {
    }

    /// <summary>
    /// The values are set explicitly: 0, 1 and 2.
    /// </summary>
    public enum SpeechVisemeFeature { SVF_None = 0, SVF_Stressed = 1, SVF_Emphasis = 2 }

    /// <summary>
    /// The 22 members take the values 0 to 21 from their position. Inserting or reordering a member
    /// would shift every later value and change which name an incoming number maps to.
    /// </summary>
    public enum SpeechVisemeType
    {
        SVP_0, SVP_1, SVP_2, SVP_3, SVP_4, SVP_5, SVP_6, SVP_7, SVP_8, SVP_9, SVP_10,
        SVP_11, SVP_12, SVP_13, SVP_14, SVP_15, SVP_16, SVP_17, SVP_18, SVP_19, SVP_20, SVP_21
    }

    /// <summary>
    /// The values are set explicitly: 0 and 1.
    /// </summary>
    public enum SpeechBookmarkOptions { SBONone = 0, SBOPause = 1 }

    /// <summary>
    /// Apart from 0, each value is a single bit. The enum has no Flags attribute, so 2 prints as
    /// "SRTEmulated", as the recognition test expects, while a combined value such as 3 prints as
    /// "3".
    /// </summary>
    public enum SpeechRecognitionType { SRTStandard = 0, SRTAutopause = 1, SRTEmulated = 2, SRTSMLTimeout = 4, SRTExtendableParse = 8, SRTReSent = 16 }

    /// <summary>
    /// The seven members take the values 0 to 6 in declaration order, so that order defines what
    /// each incoming number means.
    /// </summary>
    public enum SpeechInterference { SINone, SINoise, SINoSignal, SITooLoud, SITooQuiet, SITooFast, SITooSlow }

    /// <summary>
    /// The four values are explicit, 0 to 3, so reordering the members does not change them.
    /// </summary>
    public enum SpeechRecognizerState { SRSInactive = 0, SRSActive = 1, SRSActiveAlways = 2, SRSInactiveWithPurge = 3 }

    internal sealed partial class _ISpeechVoiceEvents_EventProvider
    {
        /// <summary>
        /// Cleanup, reached through Dispose or the finalizer: every sink still advised is unadvised and
        /// the connection point released.
        /// </summary>
        ~_ISpeechVoiceEvents_EventProvider()
        {
            // Any exception ends the cleanup at that point and is discarded, because an exception
            // escaping a finalizer ends the process.
            try
            {
                // With no connection point there is no sink to unadvise and no COM reference to
                // release.
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                // Each sink helper holds m_dwCookie, which Unadvise uses to pick out that one
                // advise connection.
                foreach (_ISpeechVoiceEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                }
                // Once ReleaseComObject has dropped the runtime wrapper's reference, the wrapper
                // in m_ConnectionPoint must not be used again.
                Marshal.ReleaseComObject(m_ConnectionPoint);
            }
            catch (Exception)
            {
            }
        }
    }

    internal sealed partial class _ISpeechRecoContextEvents_EventProvider
    {
        /// <summary>
        /// The accessors are explicit implementations, reachable only through an
        /// _ISpeechRecoContextEvents_Event reference. Each add or remove forwards the delegate to
        /// the provider's add_ or remove_ method of the same event name.
        /// </summary>
        event _ISpeechRecoContextEvents_StartStreamEventHandler _ISpeechRecoContextEvents_Event.StartStream { add { add_StartStream(value); } remove { remove_StartStream(value); } }
        event _ISpeechRecoContextEvents_EndStreamEventHandler _ISpeechRecoContextEvents_Event.EndStream { add { add_EndStream(value); } remove { remove_EndStream(value); } }
        event _ISpeechRecoContextEvents_BookmarkEventHandler _ISpeechRecoContextEvents_Event.Bookmark { add { add_Bookmark(value); } remove { remove_Bookmark(value); } }
        event _ISpeechRecoContextEvents_SoundStartEventHandler _ISpeechRecoContextEvents_Event.SoundStart { add { add_SoundStart(value); } remove { remove_SoundStart(value); } }
        event _ISpeechRecoContextEvents_SoundEndEventHandler _ISpeechRecoContextEvents_Event.SoundEnd { add { add_SoundEnd(value); } remove { remove_SoundEnd(value); } }
        event _ISpeechRecoContextEvents_PhraseStartEventHandler _ISpeechRecoContextEvents_Event.PhraseStart { add { add_PhraseStart(value); } remove { remove_PhraseStart(value); } }
        /// <summary>
        /// The recognition test uses this accessor: two handlers are added, and removing one leaves
        /// the other still called.
        /// </summary>
        event _ISpeechRecoContextEvents_RecognitionEventHandler _ISpeechRecoContextEvents_Event.Recognition { add { add_Recognition(value); } remove { remove_Recognition(value); } }
        event _ISpeechRecoContextEvents_HypothesisEventHandler _ISpeechRecoContextEvents_Event.Hypothesis { add { add_Hypothesis(value); } remove { remove_Hypothesis(value); } }
        event _ISpeechRecoContextEvents_PropertyNumberChangeEventHandler _ISpeechRecoContextEvents_Event.PropertyNumberChange { add { add_PropertyNumberChange(value); } remove { remove_PropertyNumberChange(value); } }
        event _ISpeechRecoContextEvents_PropertyStringChangeEventHandler _ISpeechRecoContextEvents_Event.PropertyStringChange { add { add_PropertyStringChange(value); } remove { remove_PropertyStringChange(value); } }
        event _ISpeechRecoContextEvents_FalseRecognitionEventHandler _ISpeechRecoContextEvents_Event.FalseRecognition { add { add_FalseRecognition(value); } remove { remove_FalseRecognition(value); } }
        event _ISpeechRecoContextEvents_InterferenceEventHandler _ISpeechRecoContextEvents_Event.Interference { add { add_Interference(value); } remove { remove_Interference(value); } }
        event _ISpeechRecoContextEvents_RequestUIEventHandler _ISpeechRecoContextEvents_Event.RequestUI { add { add_RequestUI(value); } remove { remove_RequestUI(value); } }
        event _ISpeechRecoContextEvents_RecognizerStateChangeEventHandler _ISpeechRecoContextEvents_Event.RecognizerStateChange { add { add_RecognizerStateChange(value); } remove { remove_RecognizerStateChange(value); } }
        event _ISpeechRecoContextEvents_AdaptationEventHandler _ISpeechRecoContextEvents_Event.Adaptation { add { add_Adaptation(value); } remove { remove_Adaptation(value); } }
        event _ISpeechRecoContextEvents_RecognitionForOtherContextEventHandler _ISpeechRecoContextEvents_Event.RecognitionForOtherContext { add { add_RecognitionForOtherContext(value); } remove { remove_RecognitionForOtherContext(value); } }
        event _ISpeechRecoContextEvents_AudioLevelEventHandler _ISpeechRecoContextEvents_Event.AudioLevel { add { add_AudioLevel(value); } remove { remove_AudioLevel(value); } }
        event _ISpeechRecoContextEvents_EnginePrivateEventHandler _ISpeechRecoContextEvents_Event.EnginePrivate { add { add_EnginePrivate(value); } remove { remove_EnginePrivate(value); } }

        /// <summary>
        /// Cleanup, reached through Dispose or the finalizer: every sink still advised is unadvised and
        /// the connection point released.
        /// </summary>
        ~_ISpeechRecoContextEvents_EventProvider()
        {
            // As in the voice provider, an exception stops the cleanup where it occurs and is
            // discarded, so nothing escapes the finalizer.
            try
            {
                // With no connection point, the method returns before touching the sink list.
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                // The loop unadvises each sink helper still in the list by the cookie it stored.
                foreach (_ISpeechRecoContextEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                }
                // The connection point is released only after every cookie has been unadvised on
                // it.
                Marshal.ReleaseComObject(m_ConnectionPoint);
            }
            catch (Exception)
            {
            }
        }
    }
}
