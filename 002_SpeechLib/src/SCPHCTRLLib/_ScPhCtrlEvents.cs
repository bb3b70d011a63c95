/*
 * Declares the callback interface the phone-control server calls into, plus one delegate per
 * callback so .NET code can subscribe through the events on SPhCtrlClass. Each delegate's
 * parameter list must stay identical to its interface method, or handlers will not line up with
 * the server's calls.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SCPHCTRLLib
{
    /// <summary>
    /// InterfaceIsIDispatch makes the server invoke these by DispId through IDispatch. The numbers
    /// 1–6, not the declaration order, tie each callback to its method.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("85D78854-14B2-11D2-877F-0040950374CF"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _ScPhCtrlEvents
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void ShortEvent([In] int dwCode, [In] int dwData);
        /// <summary>
        /// lpBuffer arrives as a BSTR and is converted to a managed string, and dwSize comes as a
        /// separate argument beside it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2)]
        void LongEvent([In] int dwCode, [In] int dwSize, [In, MarshalAs(UnmanagedType.BStr)] string lpBuffer);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)]
        void PlayDone([In] int dwSize);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(4)]
        void RecordDone([In] int dwSize);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void WaveInGainChanged(int dwNewGainVal);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void WaveOutVolumeChanged(int dwNewVolumeVal);
    }
    /// <summary>
    /// ComVisible(false) keeps these delegate types out of what COM clients can see, so they serve
    /// only managed handlers.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ScPhCtrlEvents_LongEventEventHandler([In] int dwCode, [In] int dwSize, [In, MarshalAs(UnmanagedType.BStr)] string lpBuffer);
    [ComVisible(false)]
    public delegate void _ScPhCtrlEvents_PlayDoneEventHandler([In] int dwSize);
    [ComVisible(false)]
    public delegate void _ScPhCtrlEvents_RecordDoneEventHandler([In] int dwSize);
    [ComVisible(false)]
    public delegate void _ScPhCtrlEvents_ShortEventEventHandler([In] int dwCode, [In] int dwData);
    [ComVisible(false)]
    public delegate void _ScPhCtrlEvents_WaveInGainChangedEventHandler(int dwNewGainVal);
    [ComVisible(false)]
    public delegate void _ScPhCtrlEvents_WaveOutVolumeChangedEventHandler(int dwNewVolumeVal);
}
