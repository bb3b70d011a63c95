/*
 * Declares a dispatch-only event interface that hsrecordplayClass names as its COM event source,
 * so ErrorDetected arrives as dispatch call 1 carrying an in/out BSTR message.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace hsrecord2;

[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[Guid("BDE0AB10-2B5C-41B1-979C-59331A6A7C27")]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
[ComImport]
public interface __hsrecordplay
{
    [DispId(1)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void ErrorDetected([In][Out][MarshalAs(UnmanagedType.BStr)] ref string msg);
}
