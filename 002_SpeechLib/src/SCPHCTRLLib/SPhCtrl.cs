/*
 * Declares the phone control's dispatch methods and its six events, then joins them. SPhCtrl
 * inherits both the method interface and the _Event interface, so one reference serves for calling
 * the server and for subscribing to it. Adding or removing a handler through the _Event interface
 * runs the provider's explicit event accessors. Each accessor hands the delegate to the provider's
 * add_ or remove_ method for that event.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

/*
 * The phone control's dispatch interface, its coclass interface and its _Event interface. These
 * describe a COM server; the event provider bridges its events to .NET handlers.
 */
namespace SCPHCTRLLib
{
    /// <summary>
    /// Calls through IDispatch are bound by DispId number, not by method name or declaration order,
    /// so each number has to match the server's. The gaps in the sequence (4, 6 to 9, 11, 12, 15 to
    /// 17, 21, 22) are numbers this interface does not bind.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ISPhCtrl
    {
        [DispId(1)]
        void Open();
        [DispId(2)]
        void Close();
        [DispId(3)]
        void Command(int dwCode, int dwData);
        [DispId(5)]
        void StopPlaying();
        [DispId(10)]
        void StopRecording();
        [DispId(13)]
        void Answer();
        [DispId(14)]
        void HangUp();
        [DispId(18)]
        void PlayTone(int dwTone);
        [DispId(19)]
        void ConfigWave();
        [DispId(20)]
        void ConfigDevice();
        [DispId(23)]
        void PausePlaying();
        [DispId(24)]
        void RestartPlaying();
        [DispId(25)]
        void ResetPlaying();
        [DispId(26)]
        void PauseRecording();
        [DispId(27)]
        void RestartRecording();
        [DispId(28)]
        void ResetRecording();
    }

    /// <summary>
    /// ComEventInterface names the source interface and the provider type. The runtime uses the
    /// provider named here to serve these events for a COM object, and the tests build the provider
    /// the same way, by reading this attribute.
    /// </summary>
    [ComEventInterface(typeof(_ScPhCtrlEvents), typeof(_ScPhCtrlEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _ScPhCtrlEvents_Event
    {
        event _ScPhCtrlEvents_ShortEventEventHandler ShortEvent;
        event _ScPhCtrlEvents_LongEventEventHandler LongEvent;
        event _ScPhCtrlEvents_PlayDoneEventHandler PlayDone;
        event _ScPhCtrlEvents_RecordDoneEventHandler RecordDone;
        event _ScPhCtrlEvents_WaveInGainChangedEventHandler WaveInGainChanged;
        event _ScPhCtrlEvents_WaveOutVolumeChangedEventHandler WaveOutVolumeChanged;
    }

    /// <summary>
    /// Has no members of its own; it only combines the method interface and the event interface.
    /// </summary>
    public interface SPhCtrl : ISPhCtrl, _ScPhCtrlEvents_Event
    {
    }

    internal sealed partial class _ScPhCtrlEvents_EventProvider
    {
        /// <summary>
        /// The six accessors are explicit implementations, so they are reachable only through a
        /// _ScPhCtrlEvents_Event reference. Each one forwards the delegate unchanged to the
        /// provider's matching add_ or remove_ method.
        /// </summary>
        event _ScPhCtrlEvents_ShortEventEventHandler _ScPhCtrlEvents_Event.ShortEvent { add { add_ShortEvent(value); } remove { remove_ShortEvent(value); } }
        event _ScPhCtrlEvents_LongEventEventHandler _ScPhCtrlEvents_Event.LongEvent { add { add_LongEvent(value); } remove { remove_LongEvent(value); } }
        event _ScPhCtrlEvents_PlayDoneEventHandler _ScPhCtrlEvents_Event.PlayDone { add { add_PlayDone(value); } remove { remove_PlayDone(value); } }
        event _ScPhCtrlEvents_RecordDoneEventHandler _ScPhCtrlEvents_Event.RecordDone { add { add_RecordDone(value); } remove { remove_RecordDone(value); } }
        event _ScPhCtrlEvents_WaveInGainChangedEventHandler _ScPhCtrlEvents_Event.WaveInGainChanged { add { add_WaveInGainChanged(value); } remove { remove_WaveInGainChanged(value); } }
        event _ScPhCtrlEvents_WaveOutVolumeChangedEventHandler _ScPhCtrlEvents_Event.WaveOutVolumeChanged { add { add_WaveOutVolumeChanged(value); } remove { remove_WaveOutVolumeChanged(value); } }
    }
}
