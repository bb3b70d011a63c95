/*
 * Declares the event source of the script control, with Error and Timeout raised by the native
 * engine, along with the handler delegates for them. Because the interface is pure IDispatch,
 * events arrive as Invoke calls with DispIds 3000 and 3001. The handlers take no arguments, so the
 * error details have to be read elsewhere.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MSScriptControl
{
    [ComVisible(false)]
    public delegate void DScriptControlSource_ErrorEventHandler();

    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [Guid("8B167D60-8605-11D0-ABCB-00A0C90FFFC0")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface DScriptControlSource
    {
        /// <summary>
        /// With PreserveSig, a failing HRESULT is not turned into a managed exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(3000)]
        void Error();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(3001)]
        void Timeout();
    }

    [ComVisible(false)]
    public delegate void DScriptControlSource_TimeoutEventHandler();
}
