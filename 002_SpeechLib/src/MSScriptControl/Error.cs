using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MSScriptControl
{
    /// <summary>
    /// Exposes the script control's error object, with a Clear method that resets it. ErrorClass is
    /// the coclass that implements it.
    /// </summary>
    [Guid("70841C78-067D-11D0-95D8-00A02463AB28")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    [ComImport]
    public interface IScriptError
    {
        /// <summary>
        /// Clear resets the error object that the script control fills when a script fails.
        /// </summary>
        [DispId(208)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Clear();
    }

    /// <summary>
    /// With no class interface generated, Clear is reached through the interfaces it implements.
    /// </summary>
    [ComImport]
    [Guid("0E59F1DE-1FBE-11D0-8FF2-00A0D10038BC")]
    [ClassInterface(ClassInterfaceType.None)]
    public class ErrorClass : IScriptError, Error
    {
        [DispId(208)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Clear();
    }
}
