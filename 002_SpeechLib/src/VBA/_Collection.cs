/*
 * Declares the dual COM interface of a keyed collection, so each call goes to an existing COM
 * object. Item is the default member at DispId 0, and GetEnumerator uses DispId -4, the standard
 * new-enum identifier that foreach relies on. Each argument is marshalled as a VARIANT, and Add's
 * Key, Before and After may be omitted.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Collections;
using System.Reflection;

namespace VBA;

[ComImport]
[DefaultMember("Item")]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
[Guid("A4C46780-499F-101B-BB78-00AA00383CBB")]
public interface _Collection : IEnumerable
{
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(0)]
    object Item([In][MarshalAs(UnmanagedType.Struct)] ref object Index);

    [DispId(1)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void Add([In][MarshalAs(UnmanagedType.Struct)] ref object Item, [Optional][MarshalAs(UnmanagedType.Struct)][In] ref object Key, [Optional][MarshalAs(UnmanagedType.Struct)][In] ref object Before, [Optional][MarshalAs(UnmanagedType.Struct)][In] ref object After);

    [DispId(2)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    int Count();

    [DispId(3)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void Remove([In][MarshalAs(UnmanagedType.Struct)] ref object Index);

    /// <summary>
    /// The new modifier hides IEnumerable.GetEnumerator, so the enumerator comes from DispId -4 on
    /// the COM object.
    /// </summary>
    [DispId(-4)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    new IEnumerator GetEnumerator();
}
