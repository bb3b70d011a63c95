/*
 * Wraps a creatable COM phone-control object for .NET code. Each method is an extern stub with no
 * managed body, and the runtime routes every call to the COM server by its DispId, passing strings
 * as BSTRs. Every method returns void, so anything the server reports back arrives through the six
 * events. The runtime ties those events to the server's outgoing _ScPhCtrlEvents interface.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SCPHCTRLLib
{
    /// <summary>
    /// ComImport means instances come from the COM class registered under this GUID, not from
    /// managed code. ClassInterfaceType.None exposes no generated class interface.
    /// ComSourceInterfaces names the outgoing interface by its namespace-qualified name, so
    /// renaming or moving _ScPhCtrlEvents breaks the event hookup.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("85D78860-14B2-11D2-877F-0040950374CF"), ComSourceInterfaces("SCPHCTRLLib._ScPhCtrlEvents\0"), ClassInterface(ClassInterfaceType.None)]
    public class SPhCtrlClass : ISPhCtrl, SPhCtrl, _ScPhCtrlEvents_Event
    {
        /// <summary>
        /// extern with InternalCall hands each call to the COM object. The DispIds skip 6–8, 15–17
        /// and 21–22. Each number must match the server's own numbering, so the gaps must not be
        /// closed by renumbering.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern void Open();
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Close();
        /// <summary>
        /// Both arguments pass through unchanged as 32-bit integers, and the server alone gives
        /// them meaning.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern void Command(int dwCode, int dwData);
        /// <summary>
        /// The file name is marshalled as a BSTR, and dwLoops is passed as a plain integer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void Play([MarshalAs(UnmanagedType.BStr)] string szFileName, int dwLoops);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void StopPlaying();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
        public virtual extern void Record([MarshalAs(UnmanagedType.BStr)] string szFileName, int dwFormat, int dwMaxTime);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern void StopRecording();
        [DispId(11), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Dial([MarshalAs(UnmanagedType.BStr)] string szDigits);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(12)]
        public virtual extern void Call([MarshalAs(UnmanagedType.BStr)] string szAddress);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(13)]
        public virtual extern void Answer();
        [DispId(14), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void HangUp();
        [DispId(18), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PlayTone(int dwTone);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(19)]
        public virtual extern void ConfigWave();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(20)]
        public virtual extern void ConfigDevice();
        [DispId(23), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PausePlaying();
        [DispId(24), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RestartPlaying();
        [DispId(25), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ResetPlaying();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(26)]
        public virtual extern void PauseRecording();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(27)]
        public virtual extern void RestartRecording();
        [DispId(28), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ResetRecording();
        /// <summary>
        /// Each event's name and parameters match a method on _ScPhCtrlEvents. That match is how
        /// the runtime routes the server's callbacks to the handlers attached here.
        /// </summary>
        public virtual extern event _ScPhCtrlEvents_ShortEventEventHandler ShortEvent;
        public virtual extern event _ScPhCtrlEvents_LongEventEventHandler LongEvent;
        public virtual extern event _ScPhCtrlEvents_PlayDoneEventHandler PlayDone;
        public virtual extern event _ScPhCtrlEvents_RecordDoneEventHandler RecordDone;
        public virtual extern event _ScPhCtrlEvents_WaveInGainChangedEventHandler WaveInGainChanged;
        public virtual extern event _ScPhCtrlEvents_WaveOutVolumeChangedEventHandler WaveOutVolumeChanged;
    }
}
