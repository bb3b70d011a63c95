/*
 * Declares the ISpAudioPlug dual COM interface: data goes in through SetData and comes back out
 * through GetData, GetDataEx and GetDataExRaw.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SIMPLEAUDIOLib
{
    /// <summary>
    /// As a dual interface, its early-bound calls use vtable slots in declaration order. CheckDLE
    /// (DispId 1003) therefore stays last, even though its number falls between GetData (1002) and
    /// GetDataEx (1004). Reordering the methods would call the wrong server entry.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), Guid("1CE52E86-6B75-4749-BBAC-3D23626DA469")]
    public interface ISpAudioPlug
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3e8)]
        void Init([In] bool fWrite, [In] SpeechAudioFormatType FormatType);
        [DispId(0x3e9), MethodImpl(MethodImplOptions.InternalCall)]
        int SetData([In, MarshalAs(UnmanagedType.Struct)] object vData);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3ea)]
        object GetData();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3ec)]
        Array GetDataEx();
        [DispId(0x3ed), MethodImpl(MethodImplOptions.InternalCall)]
        Array GetDataExRaw();
        [DispId(0x3eb), MethodImpl(MethodImplOptions.InternalCall)]
        int CheckDLE([In, MarshalAs(UnmanagedType.Struct)] ref object vData);
    }
}
