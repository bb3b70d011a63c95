/*
 * Gives .NET code a creatable COM object that implements ISpAudioPlug. Each extern method forwards
 * to the server, and because none uses PreserveSig, a failure HRESULT surfaces as an exception
 * rather than a return value.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SIMPLEAUDIOLib
{
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("F0CB433F-9453-466A-A35E-95909872E2A9")]
    public class SpAudioPlugClass : ISpAudioPlug, SpAudioPlug
    {
        [DispId(0x3e8), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([In] bool fWrite, [In] SpeechAudioFormatType FormatType);
        /// <summary>
        /// UnmanagedType.Struct sends the object as a VARIANT, and the int returned is the server's
        /// result value, not an HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3e9)]
        public virtual extern int SetData([In, MarshalAs(UnmanagedType.Struct)] object vData);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3ea)]
        public virtual extern object GetData();
        /// <summary>
        /// Array results come back as SAFEARRAYs converted to managed arrays.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3ec)]
        public virtual extern Array GetDataEx();
        [DispId(0x3ed), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern Array GetDataExRaw();
        /// <summary>
        /// The VARIANT is passed by reference, so the server may replace vData and the caller sees
        /// the new value afterward.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3eb)]
        public virtual extern int CheckDLE([In, MarshalAs(UnmanagedType.Struct)] ref object vData);
    }
}
