/*
 * Declares the COM-facing side of two event bridges. Each source interface lists one IDispatch
 * method per event, identified by DispId. Each delegate copies one method's parameter list, and
 * each _Event interface exposes one .NET event per delegate, tied by ComEventInterface to the
 * source interface and a provider class. The provider classes implement the _Event events by
 * forwarding += and -= to their add_ and remove_ methods, and their finalizers unadvise whatever
 * sinks are still listed. The empty interfaces and the enums supply the parameter types for these
 * signatures.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

/*
 * The recordset's and connection's event source interfaces, their handler delegates and _Event
 * interfaces, and the coclass interfaces and enums that the declarations use. These describe
 * COM servers; the event providers bridge their events to .NET handlers.
 */
namespace ADODB
{
    /// <summary>
    /// InterfaceIsIDispatch means calls reach these methods through IDispatch by DispId, not by
    /// vtable slot. So the DispId values, not the declaration order, must match what the source
    /// fires.
    /// </summary>
    [ComImport, Guid("00000266-0000-0010-8000-00AA006D2EA4"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    public interface RecordsetEvents
    {
        /// <summary>
        /// Recordset events take DispIds 9 through 19, one per method. The connection events below
        /// use 0 through 8, and each source keeps its own numbering.
        /// </summary>
        [DispId(9)]
        void WillChangeField(int param0, object param1, ref EventStatusEnum param2, Recordset param3);
        [DispId(10)]
        void FieldChangeComplete(int param0, object param1, Error param2, ref EventStatusEnum param3, Recordset param4);
        [DispId(11)]
        void WillChangeRecord(EventReasonEnum param0, int param1, ref EventStatusEnum param2, Recordset param3);
        [DispId(12)]
        void RecordChangeComplete(EventReasonEnum param0, int param1, Error param2, ref EventStatusEnum param3, Recordset param4);
        [DispId(13)]
        void WillChangeRecordset(EventReasonEnum param0, ref EventStatusEnum param1, Recordset param2);
        [DispId(14)]
        void RecordsetChangeComplete(EventReasonEnum param0, Error param1, ref EventStatusEnum param2, Recordset param3);
        [DispId(15)]
        void WillMove(EventReasonEnum param0, ref EventStatusEnum param1, Recordset param2);
        [DispId(16)]
        void MoveComplete(EventReasonEnum param0, Error param1, ref EventStatusEnum param2, Recordset param3);
        /// <summary>
        /// Both leading parameters are ref, so a handler may assign either one and the caller sees
        /// the new value once the call returns.
        /// </summary>
        [DispId(17)]
        void EndOfRecordset(ref bool param0, ref EventStatusEnum param1, Recordset param2);
        [DispId(18)]
        void FetchProgress(int param0, int param1, ref EventStatusEnum param2, Recordset param3);
        [DispId(19)]
        void FetchComplete(Error param0, ref EventStatusEnum param1, Recordset param2);
    }

    /// <summary>
    /// Each delegate has exactly the parameters of the interface method with the same name, ref
    /// modifiers included. A handler therefore receives the same arguments as the COM method, and
    /// its assignments to ref parameters come back through the same path.
    /// </summary>
    public delegate void RecordsetEvents_WillChangeFieldEventHandler(int param0, object param1, ref EventStatusEnum param2, Recordset param3);
    public delegate void RecordsetEvents_FieldChangeCompleteEventHandler(int param0, object param1, Error param2, ref EventStatusEnum param3, Recordset param4);
    public delegate void RecordsetEvents_WillChangeRecordEventHandler(EventReasonEnum param0, int param1, ref EventStatusEnum param2, Recordset param3);
    public delegate void RecordsetEvents_RecordChangeCompleteEventHandler(EventReasonEnum param0, int param1, Error param2, ref EventStatusEnum param3, Recordset param4);
    public delegate void RecordsetEvents_WillChangeRecordsetEventHandler(EventReasonEnum param0, ref EventStatusEnum param1, Recordset param2);
    public delegate void RecordsetEvents_RecordsetChangeCompleteEventHandler(EventReasonEnum param0, Error param1, ref EventStatusEnum param2, Recordset param3);
    public delegate void RecordsetEvents_WillMoveEventHandler(EventReasonEnum param0, ref EventStatusEnum param1, Recordset param2);
    public delegate void RecordsetEvents_MoveCompleteEventHandler(EventReasonEnum param0, Error param1, ref EventStatusEnum param2, Recordset param3);
    public delegate void RecordsetEvents_EndOfRecordsetEventHandler(ref bool param0, ref EventStatusEnum param1, Recordset param2);
    public delegate void RecordsetEvents_FetchProgressEventHandler(int param0, int param1, ref EventStatusEnum param2, Recordset param3);
    public delegate void RecordsetEvents_FetchCompleteEventHandler(Error param0, ref EventStatusEnum param1, Recordset param2);

    /// <summary>
    /// ComEventInterface names the source interface and the provider type. The runtime uses it to
    /// route += and -= on a COM object's events to a provider instance, and that is how the
    /// explicit event implementations below get called.
    /// </summary>
    [ComEventInterface(typeof(RecordsetEvents), typeof(RecordsetEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface RecordsetEvents_Event
    {
        event RecordsetEvents_WillChangeFieldEventHandler WillChangeField;
        event RecordsetEvents_FieldChangeCompleteEventHandler FieldChangeComplete;
        event RecordsetEvents_WillChangeRecordEventHandler WillChangeRecord;
        event RecordsetEvents_RecordChangeCompleteEventHandler RecordChangeComplete;
        event RecordsetEvents_WillChangeRecordsetEventHandler WillChangeRecordset;
        event RecordsetEvents_RecordsetChangeCompleteEventHandler RecordsetChangeComplete;
        event RecordsetEvents_WillMoveEventHandler WillMove;
        event RecordsetEvents_MoveCompleteEventHandler MoveComplete;
        event RecordsetEvents_EndOfRecordsetEventHandler EndOfRecordset;
        event RecordsetEvents_FetchProgressEventHandler FetchProgress;
        event RecordsetEvents_FetchCompleteEventHandler FetchComplete;
    }

    /// <summary>
    /// Same IDispatch pattern as the recordset source, with DispIds 0 through 8.
    /// </summary>
    [ComImport, Guid("00000400-0000-0010-8000-00AA006D2EA4"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    public interface ConnectionEvents
    {
        [DispId(0)]
        void InfoMessage(Error param0, ref EventStatusEnum param1, Connection param2);
        [DispId(1)]
        void BeginTransComplete(int param0, Error param1, ref EventStatusEnum param2, Connection param3);
        [DispId(2)]
        void CommitTransComplete(Error param0, ref EventStatusEnum param1, Connection param2);
        [DispId(3)]
        void RollbackTransComplete(Error param0, ref EventStatusEnum param1, Connection param2);
        /// <summary>
        /// Five parameters are ref, including the string and the cursor and lock types, so a
        /// handler's assignments to them are visible to the caller after the call.
        /// </summary>
        [DispId(4)]
        void WillExecute(ref string param0, ref CursorTypeEnum param1, ref LockTypeEnum param2, ref int param3, ref EventStatusEnum param4, Command param5, Recordset param6, Connection param7);
        [DispId(5)]
        void ExecuteComplete(int param0, Error param1, ref EventStatusEnum param2, Command param3, Recordset param4, Connection param5);
        /// <summary>
        /// The three strings and the int are all ref, so a handler can assign a new value to each.
        /// </summary>
        [DispId(6)]
        void WillConnect(ref string param0, ref string param1, ref string param2, ref int param3, ref EventStatusEnum param4, Connection param5);
        [DispId(7)]
        void ConnectComplete(Error param0, ref EventStatusEnum param1, Connection param2);
        [DispId(8)]
        void Disconnect(ref EventStatusEnum param0, Connection param1);
    }

    /// <summary>
    /// Nine delegates, one per ConnectionEvents method and in DispId order, following the same
    /// signature rule as the recordset delegates.
    /// </summary>
    public delegate void ConnectionEvents_InfoMessageEventHandler(Error param0, ref EventStatusEnum param1, Connection param2);
    public delegate void ConnectionEvents_BeginTransCompleteEventHandler(int param0, Error param1, ref EventStatusEnum param2, Connection param3);
    public delegate void ConnectionEvents_CommitTransCompleteEventHandler(Error param0, ref EventStatusEnum param1, Connection param2);
    public delegate void ConnectionEvents_RollbackTransCompleteEventHandler(Error param0, ref EventStatusEnum param1, Connection param2);
    public delegate void ConnectionEvents_WillExecuteEventHandler(ref string param0, ref CursorTypeEnum param1, ref LockTypeEnum param2, ref int param3, ref EventStatusEnum param4, Command param5, Recordset param6, Connection param7);
    public delegate void ConnectionEvents_ExecuteCompleteEventHandler(int param0, Error param1, ref EventStatusEnum param2, Command param3, Recordset param4, Connection param5);
    public delegate void ConnectionEvents_WillConnectEventHandler(ref string param0, ref string param1, ref string param2, ref int param3, ref EventStatusEnum param4, Connection param5);
    public delegate void ConnectionEvents_ConnectCompleteEventHandler(Error param0, ref EventStatusEnum param1, Connection param2);
    public delegate void ConnectionEvents_DisconnectEventHandler(ref EventStatusEnum param0, Connection param1);

    /// <summary>
    /// Links the connection events to ConnectionEvents_EventProvider. Its add_ and remove_ methods
    /// lock, advise one sink per handler and release the connection point after the last removal.
    /// </summary>
    [ComEventInterface(typeof(ConnectionEvents), typeof(ConnectionEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface ConnectionEvents_Event
    {
        event ConnectionEvents_InfoMessageEventHandler InfoMessage;
        event ConnectionEvents_BeginTransCompleteEventHandler BeginTransComplete;
        event ConnectionEvents_CommitTransCompleteEventHandler CommitTransComplete;
        event ConnectionEvents_RollbackTransCompleteEventHandler RollbackTransComplete;
        event ConnectionEvents_WillExecuteEventHandler WillExecute;
        event ConnectionEvents_ExecuteCompleteEventHandler ExecuteComplete;
        event ConnectionEvents_WillConnectEventHandler WillConnect;
        event ConnectionEvents_ConnectCompleteEventHandler ConnectComplete;
        event ConnectionEvents_DisconnectEventHandler Disconnect;
    }

    /// <summary>
    /// Declares no members, so code holding one can only pass the reference on, compare it or cast
    /// it. The same holds for the three interfaces below.
    /// </summary>
    public interface Recordset { }

    public interface Connection { }

    public interface Command { }

    public interface Error { }

    /// <summary>
    /// ComImport with its own Guid. Every member comes from _Stream, and this interface adds none.
    /// </summary>
    [ComImport, Guid("00000565-0000-0010-8000-00AA006D2EA4")]
    public interface Stream : _Stream { }

    /// <summary>
    /// No member is 0, so a zero-initialized value of this enum matches no name and ToString prints
    /// the number.
    /// </summary>
    public enum EventStatusEnum { adStatusOK = 1, adStatusErrorsOccurred = 2, adStatusCantDeny = 3, adStatusCancel = 4, adStatusUnwantedEvent = 5 }

    public enum EventReasonEnum
    {
        adRsnAddNew = 1, adRsnDelete = 2, adRsnUpdate = 3, adRsnUndoUpdate = 4, adRsnUndoAddNew = 5, adRsnUndoDelete = 6,
        adRsnRequery = 7, adRsnResynch = 8, adRsnClose = 9, adRsnMove = 10, adRsnFirstChange = 11,
        adRsnMoveFirst = 12, adRsnMoveNext = 13, adRsnMovePrevious = 14, adRsnMoveLast = 15
    }

    /// <summary>
    /// -1 marks the unspecified case here and in LockTypeEnum. LockTypeEnum has no 0 member, while
    /// CursorTypeEnum uses 0 for forward-only.
    /// </summary>
    public enum CursorTypeEnum { adOpenUnspecified = -1, adOpenForwardOnly = 0, adOpenKeyset = 1, adOpenDynamic = 2, adOpenStatic = 3 }

    public enum LockTypeEnum { adLockUnspecified = -1, adLockReadOnly = 1, adLockPessimistic = 2, adLockOptimistic = 3, adLockBatchOptimistic = 4 }

    public enum ConnectModeEnum { adModeUnknown = 0, adModeRead = 1, adModeWrite = 2, adModeReadWrite = 3 }

    public enum StreamOpenOptionsEnum { adOpenStreamUnspecified = -1, adOpenStreamAsync = 1, adOpenStreamFromRecord = 4 }

    public enum SaveOptionsEnum { adSaveCreateNotExist = 1, adSaveCreateOverWrite = 2 }

    public enum StreamWriteEnum { adWriteChar = 0, adWriteLine = 1 }

    internal sealed partial class RecordsetEvents_EventProvider
    {
        /// <summary>
        /// Explicit implementations reachable only through RecordsetEvents_Event. Each += and -=
        /// becomes a call to the add_ or remove_ method of the same name, so that method's
        /// bookkeeping runs for every subscription.
        /// </summary>
        event RecordsetEvents_WillChangeFieldEventHandler RecordsetEvents_Event.WillChangeField { add { add_WillChangeField(value); } remove { remove_WillChangeField(value); } }
        event RecordsetEvents_FieldChangeCompleteEventHandler RecordsetEvents_Event.FieldChangeComplete { add { add_FieldChangeComplete(value); } remove { remove_FieldChangeComplete(value); } }
        event RecordsetEvents_WillChangeRecordEventHandler RecordsetEvents_Event.WillChangeRecord { add { add_WillChangeRecord(value); } remove { remove_WillChangeRecord(value); } }
        event RecordsetEvents_RecordChangeCompleteEventHandler RecordsetEvents_Event.RecordChangeComplete { add { add_RecordChangeComplete(value); } remove { remove_RecordChangeComplete(value); } }
        event RecordsetEvents_WillChangeRecordsetEventHandler RecordsetEvents_Event.WillChangeRecordset { add { add_WillChangeRecordset(value); } remove { remove_WillChangeRecordset(value); } }
        event RecordsetEvents_RecordsetChangeCompleteEventHandler RecordsetEvents_Event.RecordsetChangeComplete { add { add_RecordsetChangeComplete(value); } remove { remove_RecordsetChangeComplete(value); } }
        event RecordsetEvents_WillMoveEventHandler RecordsetEvents_Event.WillMove { add { add_WillMove(value); } remove { remove_WillMove(value); } }
        event RecordsetEvents_MoveCompleteEventHandler RecordsetEvents_Event.MoveComplete { add { add_MoveComplete(value); } remove { remove_MoveComplete(value); } }
        event RecordsetEvents_EndOfRecordsetEventHandler RecordsetEvents_Event.EndOfRecordset { add { add_EndOfRecordset(value); } remove { remove_EndOfRecordset(value); } }
        event RecordsetEvents_FetchProgressEventHandler RecordsetEvents_Event.FetchProgress { add { add_FetchProgress(value); } remove { remove_FetchProgress(value); } }
        event RecordsetEvents_FetchCompleteEventHandler RecordsetEvents_Event.FetchComplete { add { add_FetchComplete(value); } remove { remove_FetchComplete(value); } }

        /// <summary>
        /// Cleanup, reached through Dispose or the finalizer: every sink still advised is unadvised and
        /// the connection point released.
        /// </summary>
        ~RecordsetEvents_EventProvider()
        {
            // The empty catch swallows any exception from Unadvise or the release, so neither
            // Dispose nor finalization passes one to its caller.
            try
            {
                // A null connection point means nothing is advised, whether no handler was ever
                // added or the last one was removed, so there is nothing to unadvise or release.
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                foreach (RecordsetEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                {
                    // Unadvise takes the cookie stored on each sink when it was advised, with one
                    // call per listed sink.
                    m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                }
                // The release comes after the loop, because each Unadvise goes through this
                // connection point.
                Marshal.ReleaseComObject(m_ConnectionPoint);
            }
            catch (Exception)
            {
            }
        }
    }

    internal sealed partial class ConnectionEvents_EventProvider
    {
        /// <summary>
        /// Subscribing through ConnectionEvents_Event lands in add_InfoMessage and its siblings,
        /// which lock on this instance and advise one new sink per call.
        /// </summary>
        event ConnectionEvents_InfoMessageEventHandler ConnectionEvents_Event.InfoMessage { add { add_InfoMessage(value); } remove { remove_InfoMessage(value); } }
        event ConnectionEvents_BeginTransCompleteEventHandler ConnectionEvents_Event.BeginTransComplete { add { add_BeginTransComplete(value); } remove { remove_BeginTransComplete(value); } }
        event ConnectionEvents_CommitTransCompleteEventHandler ConnectionEvents_Event.CommitTransComplete { add { add_CommitTransComplete(value); } remove { remove_CommitTransComplete(value); } }
        event ConnectionEvents_RollbackTransCompleteEventHandler ConnectionEvents_Event.RollbackTransComplete { add { add_RollbackTransComplete(value); } remove { remove_RollbackTransComplete(value); } }
        event ConnectionEvents_WillExecuteEventHandler ConnectionEvents_Event.WillExecute { add { add_WillExecute(value); } remove { remove_WillExecute(value); } }
        event ConnectionEvents_ExecuteCompleteEventHandler ConnectionEvents_Event.ExecuteComplete { add { add_ExecuteComplete(value); } remove { remove_ExecuteComplete(value); } }
        event ConnectionEvents_WillConnectEventHandler ConnectionEvents_Event.WillConnect { add { add_WillConnect(value); } remove { remove_WillConnect(value); } }
        event ConnectionEvents_ConnectCompleteEventHandler ConnectionEvents_Event.ConnectComplete { add { add_ConnectComplete(value); } remove { remove_ConnectComplete(value); } }
        event ConnectionEvents_DisconnectEventHandler ConnectionEvents_Event.Disconnect { add { add_Disconnect(value); } remove { remove_Disconnect(value); } }

        /// <summary>
        /// Cleanup, reached through Dispose or the finalizer: every sink still advised is unadvised and
        /// the connection point released.
        /// </summary>
        ~ConnectionEvents_EventProvider()
        {
            // If Unadvise throws partway, the catch ends the method, so the remaining sinks stay
            // advised and the release below is skipped.
            try
            {
                // Null here means either Init has not run yet or a final remove has reset the
                // provider.
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                // Unlike the add and remove methods, this loop runs without locking on the
                // instance.
                foreach (ConnectionEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                }
                // Dispose reaches this cleanup by invoking Object.Finalize through reflection,
                // which dispatches to this override. It then suppresses finalization, so the
                // runtime does not run the cleanup a second time.
                Marshal.ReleaseComObject(m_ConnectionPoint);
            }
            catch (Exception)
            {
            }
        }
    }
}
