/*
 * Declares a dual, non-extensible COM interface with eight methods, which hsrecordplayClass
 * implements under the same DispIds.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace hsrecord2;

[ComImport]
[Guid("C9B8687D-F497-4520-98A0-ED20C8634473")]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
public interface _hsrecordplay
{
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809344)]
    void main();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809345)]
    void Shutdown();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809346)]
    string Init();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809347)]
    bool IsPlayingWave();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809348)]
    void StopPlaying();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809349)]
    void StopRecording();

    /// <summary>
    /// fname is passed as a BSTR and maxlen as a 16-bit short; both are in/out, so values the COM
    /// side writes are copied back into the caller's variables.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809350)]
    void Play([In][Out][MarshalAs(UnmanagedType.BStr)] ref string fname, [In][Out] ref short maxlen);

    /// <summary>
    /// The in/out rule from Play applies here too; format and maxtime are 16-bit shorts, so they
    /// cannot hold values above 32767.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809351)]
    void Record([In][Out][MarshalAs(UnmanagedType.BStr)] ref string fname, [In][Out] ref short format, [In][Out] ref short maxtime);
}
