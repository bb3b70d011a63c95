/*
 * Declares managed views of a COM stream object so the application can read and write binary data
 * or text through ADO. Every method has no managed body: each call crosses into the native
 * component through COM interop, either through the dual interface's table of functions or
 * late-bound by the DispId shown. Callers open the stream first, then read, write, copy or save
 * it, and close it when done. Optional arguments take the defaults written here whenever the
 * caller leaves them out.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ADODB
{
    /// <summary>
    /// Member order decides the native slot each call goes to, so moving or inserting a member
    /// sends calls to the wrong native method.
    /// </summary>
    [Guid("00000565-0000-0010-8000-00AA006D2EA4")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface _Stream
    {
        /// <summary>
        /// When no count is given, -1 is sent on unchanged and the component reads everything that
        /// is left; the data comes back boxed as an object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(9)]
        object Read([In] int NumBytes = -1);

        /// <summary>
        /// Source is passed as a VARIANT and may be left out; the blank user name and password are
        /// sent as empty BSTRs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(10)]
        void Open([In][MarshalAs(UnmanagedType.Struct)][Optional] object Source, [In] ConnectModeEnum Mode = ConnectModeEnum.adModeUnknown, [In] StreamOpenOptionsEnum Options = StreamOpenOptionsEnum.adOpenStreamUnspecified, [In][MarshalAs(UnmanagedType.BStr)] string UserName = "", [In][MarshalAs(UnmanagedType.BStr)] string Password = "");

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(11)]
        void Close();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(12)]
        void SkipLine();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(13)]
        void Write([In][MarshalAs(UnmanagedType.Struct)] object Buffer);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(14)]
        void SetEOS();

        /// <summary>
        /// DestStream must be an open stream, and a CharNumber of -1 copies the rest of this one.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(15)]
        void CopyTo([In][MarshalAs(UnmanagedType.Interface)] Stream DestStream, [In][ComAliasName("ADODB.ADO_LONGPTR")] int CharNumber = -1);

        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Flush();

        /// <summary>
        /// By default the save fails if the file already exists rather than overwriting it.
        /// </summary>
        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void SaveToFile([In][MarshalAs(UnmanagedType.BStr)] string FileName, [In] SaveOptionsEnum Options = SaveOptionsEnum.adSaveCreateNotExist);

        [DispId(18)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void LoadFromFile([In][MarshalAs(UnmanagedType.BStr)] string FileName);

        /// <summary>
        /// Like Read, but it returns a string, and -1 asks for all remaining text.
        /// </summary>
        [DispId(19)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        string ReadText([In] int NumChars = -1);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(20)]
        void WriteText([In][MarshalAs(UnmanagedType.BStr)] string Data, [In] StreamWriteEnum Options = StreamWriteEnum.adWriteChar);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(21)]
        void Cancel();
    }
}
