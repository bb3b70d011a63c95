/*
 * Describes one replication filter in read-only form, giving its table name, its filter type and
 * its criteria text. Instances come from the filter collection and cannot be changed here.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace JRO
{
    [Guid("D2D139E1-B6CA-11D1-9F31-00C04FC29D52")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    [ComImport]
    public interface Filter
    {
        /// <summary>
        /// Each getter is a native call, so reading a property twice makes two calls across
        /// interop.
        /// </summary>
        [DispId(1610743808)]
        string TableName { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][DispId(1610743808)] get; }

        [DispId(1610743809)]
        FilterTypeEnum FilterType { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][DispId(1610743809)] get; }

        [DispId(1610743810)]
        string FilterCriteria { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][DispId(1610743810)] get; }
    }
}
