/*
 * Exposes the Jet engine's maintenance calls to managed code: compacting a database from one
 * connection string to another, and refreshing the cache of an open ADO connection. The enums give
 * the replication options as native numeric values. JetEngineClass is the creatable coclass, and
 * creating it with new starts the native component through COM activation.
 */
using ADODB;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace JRO
{
    /// <summary>
    /// The explicit numbers must match the native type library, and some values leave gaps, such as
    /// 1 in UpdatabilityEnum.
    /// </summary>
    [Guid("D2D139DF-B6CA-11D1-9F31-00C04FC29D52")]
    public enum ReplicaTypeEnum
    {
        jrRepTypeNotReplicable = 0,
        jrRepTypeDesignMaster = 1,
        jrRepTypeFull = 2,
        jrRepTypePartial = 3,
    }

    [Guid("5EBA3970-061E-11D2-BB77-00C04FAE22DA")]
    public enum SyncModeEnum
    {
        jrSyncModeIndirect = 1,
        jrSyncModeDirect = 2,
        jrSyncModeInternet = 3,
    }

    [Guid("60C05416-B6D0-11D1-9F31-00C04FC29D52")]
    public enum SyncTypeEnum
    {
        jrSyncTypeExport = 1,
        jrSyncTypeImport = 2,
        jrSyncTypeImpExp = 3,
    }

    [Guid("B42FBFF6-B6CF-11D1-9F31-00C04FC29D52")]
    public enum UpdatabilityEnum
    {
        jrRepUpdFull = 0,
        jrRepUpdReadOnly = 2,
    }

    [Guid("6877D21A-B6CE-11D1-9F31-00C04FC29D52")]
    public enum VisibilityEnum
    {
        /// <summary>
        /// The visibility values are powers of two, 1, 2 and 4.
        /// </summary>
        jrRepVisibilityGlobal = 1,
        jrRepVisibilityLocal = 2,
        jrRepVisibilityAnon = 4,
    }

    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    [Guid("9F63D980-FF25-11D1-BB6F-00C04FAE22DA")]
    [ComImport]
    public interface IJetEngine
    {
        /// <summary>
        /// Both arguments are connection strings, one for the source and one for the compacted copy
        /// to create.
        /// </summary>
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void CompactDatabase([In][MarshalAs(UnmanagedType.BStr)] string SourceConnection, [In][MarshalAs(UnmanagedType.BStr)] string Destconnection);

        /// <summary>
        /// Connection is an ADODB connection passed as a COM interface pointer.
        /// </summary>
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void RefreshCache([In][MarshalAs(UnmanagedType.Interface)] Connection Connection);
    }

    /// <summary>
    /// ClassInterfaceType.None means no class interface is generated, so callers reach the methods
    /// through the interfaces the class implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("DE88C160-FF2C-11D1-BB6F-00C04FAE22DA")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public class JetEngineClass : IJetEngine, JetEngine
    {
        /// <summary>
        /// These extern members must keep the same signatures and DispIds as IJetEngine, or calls
        /// through the class and through the interface would disagree.
        /// </summary>
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void CompactDatabase([In][MarshalAs(UnmanagedType.BStr)] string SourceConnection, [In][MarshalAs(UnmanagedType.BStr)] string Destconnection);

        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void RefreshCache([In][MarshalAs(UnmanagedType.Interface)] Connection Connection);
    }
}
