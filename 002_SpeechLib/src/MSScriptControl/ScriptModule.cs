/*
 * Declares the script control's module interface along with the collections of procedures and
 * modules. Code is first added to a module and can then be evaluated as an expression, run as a
 * statement or called as a named procedure. The module collection creates modules by name, and
 * both collections can be walked with foreach through their DispId -4 enumerators.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MSScriptControl
{
    /// <summary>
    /// DefaultMember names Name as the default member, which is not declared in this interface.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    [Guid("70841C70-067D-11D0-95D8-00A02463AB28")]
    [DefaultMember("Name")]
    [ComImport]
    public interface IScriptModule
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(2000)]
        void AddCode([In][MarshalAs(UnmanagedType.BStr)] string Code);

        /// <summary>
        /// Eval returns a value, while ExecuteStatement returns nothing, so only Eval suits
        /// expressions whose result is needed.
        /// </summary>
        [DispId(2001)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object Eval([In][MarshalAs(UnmanagedType.BStr)] string Expression);

        [DispId(2002)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ExecuteStatement([In][MarshalAs(UnmanagedType.BStr)] string Statement);

        /// <summary>
        /// Parameters is marshalled as a SAFEARRAY of VARIANTs and passed by ref, so the array can
        /// be replaced when the call returns.
        /// </summary>
        [DispId(2003)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object Run([In][MarshalAs(UnmanagedType.BStr)] string ProcedureName, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)][In] ref object[] Parameters);
    }

    [Guid("70841C71-067D-11D0-95D8-00A02463AB28")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    [ComImport]
    public interface IScriptProcedureCollection : IEnumerable
    {
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        new IEnumerator GetEnumerator();
    }

    [Guid("70841C6F-067D-11D0-95D8-00A02463AB28")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    [ComImport]
    public interface IScriptModuleCollection : IEnumerable
    {
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        new IEnumerator GetEnumerator();

        /// <summary>
        /// Object is an optional VARIANT passed by ref. The new Module comes back from the native
        /// collection.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        Module Add([In][MarshalAs(UnmanagedType.BStr)] string Name, [Optional][In][MarshalAs(UnmanagedType.Struct)] ref object Object);
    }
}
