/*
 * Imports a creatable COM class whose extern members have no managed bodies, so each call goes to
 * the COM object under the DispIds of _hsrecordplay. ClassInterfaceType.None stops the runtime
 * from generating a class interface, so COM clients see only the implemented interfaces.
 * ComSourceInterfaces names __hsrecordplay as the event source, and the trailing null character
 * ends that list. The ErrorDetected event connects managed handlers to the source's callback.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace hsrecord2;

[ClassInterface(ClassInterfaceType.None)]
[ComSourceInterfaces("hsrecord2.__hsrecordplay\0")]
[TypeLibType(TypeLibTypeFlags.FCanCreate)]
[Guid("C5AED0D2-7F46-43EC-B52D-93D66DAE1421")]
[ComImport]
public class hsrecordplayClass : _hsrecordplay, hsrecordplay, __hsrecordplay_Event
{
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809344)]
    public virtual extern void main();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809345)]
    public virtual extern void Shutdown();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809346)]
    public virtual extern string Init();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809347)]
    public virtual extern bool IsPlayingWave();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809348)]
    public virtual extern void StopPlaying();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809349)]
    public virtual extern void StopRecording();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809350)]
    public virtual extern void Play([In][Out][MarshalAs(UnmanagedType.BStr)] ref string fname, [In][Out] ref short maxlen);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809351)]
    public virtual extern void Record([In][Out][MarshalAs(UnmanagedType.BStr)] ref string fname, [In][Out] ref short format, [In][Out] ref short maxtime);

    public virtual extern event __hsrecordplay_ErrorDetectedEventHandler ErrorDetected;
}
