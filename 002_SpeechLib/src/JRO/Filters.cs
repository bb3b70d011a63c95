/*
 * Wraps the COM collection of replication filters so that managed code can count them, look them
 * up, loop over them, add new ones and delete them. Items come back as Filter objects. Refresh
 * reloads the collection from the component, and Append and Delete change it there.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace JRO
{
    [Guid("D2D139E2-B6CA-11D1-9F31-00C04FC29D52")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    [ComImport]
    public interface Filters : IEnumerable
    {
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Refresh();

        /// <summary>
        /// DispId -4 is the COM enumerator slot; foreach over the collection comes through here.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        new IEnumerator GetEnumerator();

        [DispId(1610743810)]
        int Count
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1610743810)]
            get;
        }

        /// <summary>
        /// DispId 0 makes this the default member. The index is sent as a VARIANT, so one indexer
        /// accepts either a position or a name.
        /// </summary>
        [DispId(0)]
        Filter this[[MarshalAs(UnmanagedType.Struct)][In] object Index] { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][DispId(0)] get; }

        /// <summary>
        /// FilterType chooses how the component reads FilterCriteria, either as a table filter or
        /// as a relationship filter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610743812)]
        void Append([In][MarshalAs(UnmanagedType.BStr)] string TableName, [In] FilterTypeEnum FilterType, [In][MarshalAs(UnmanagedType.BStr)] string FilterCriteria);

        /// <summary>
        /// Index is a VARIANT here too, just as in the indexer.
        /// </summary>
        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Delete([MarshalAs(UnmanagedType.Struct)][In] object Index);
    }

    [Guid("72769F94-BF78-11D1-AC4D-00C04FC29F8F")]
    public enum FilterTypeEnum
    {
        /// <summary>
        /// These numbers are the values the native library expects, so they must not be changed.
        /// </summary>
        jrFilterTypeTable = 1,
        jrFilterTypeRelationship = 2,
    }
}
