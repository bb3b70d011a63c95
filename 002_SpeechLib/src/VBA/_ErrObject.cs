/*
 * Declares the dual COM interface of an error object, where Raise takes a required error number
 * plus optional VARIANT arguments.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Reflection;

namespace VBA;

[ComImport]
[Guid("A4C466B8-499F-101B-BB78-00AA00383CBB")]
[DefaultMember("Number")]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
public interface _ErrObject
{
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610743818)]
    void Raise([In] int Number, [In][MarshalAs(UnmanagedType.Struct)][Optional] ref object Source, [In][MarshalAs(UnmanagedType.Struct)][Optional] ref object Description, [In][MarshalAs(UnmanagedType.Struct)][Optional] ref object HelpFile, [In][MarshalAs(UnmanagedType.Struct)][Optional] ref object HelpContext);

    /// <summary>
    /// PreserveSig keeps the declared void signature with no HRESULT-to-exception translation, so a
    /// failing Clear throws no managed exception.
    /// </summary>
    [DispId(1610743819)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void Clear();
}
