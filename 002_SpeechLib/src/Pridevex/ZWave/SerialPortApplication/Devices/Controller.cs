/*
 * Drives a Z-Wave controller through serial API function codes sent over an ISessionLayer. Each
 * call becomes a request frame, and the method then reads back a direct response, a fixed number
 * of frames, or nothing. Network management operations such as inclusion, removal, failed-node
 * replacement, learn mode, controller change and node info requests share one pattern: set
 * waitForEvent, reset the response signal, send the request, block in
 * WaitOneSignalResponseReceived, then return a result field.
 * OnSessionLayerResponseReceivedCustomActions fills those fields from callback frames, raises the
 * public events, and on completion statuses sends stop requests or sets the signal. StopRequest
 * can release a blocked caller from outside, and frames whose command type the callback switch
 * does not list are passed on raw through UnsolititedFrameReceived.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

using Pridevex.Framework;
using Pridevex.ZWave;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Devices;
using Pridevex.ZWave.LogFile;
using Pridevex.ZWave.Events;
using Pridevex.ZWave.Exceptions;
using Pridevex.ZWave.Serial;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
    /// <summary>
    /// Builds on Device, which supplies SessionLayer, Capability, Id, HomeId, Version and the
    /// response signal helpers used here, and overrides the session callback hook so
    /// controller-specific callback frames end up in this class.
    /// </summary>
    public class Controller : Device, IController
    {
        /// <summary>
        /// Controller constructor
        /// </summary>
        protected Controller()
            : base()
        {
        }

        /// <summary>
        /// With a null session layer no CommandClassesStore is created, so CommandClassesStore
        /// stays null until a caller assigns it through the property; GetNodes reads it for every
        /// included node.
        /// </summary>
        public Controller(ISessionLayer sessionLayer, bool useExternalCommandClassesStorage)
            : base(sessionLayer)
        {
            if(sessionLayer != null)
            {
                // The store is given this controller and the storage flag exactly as passed in.
                mCommandClassesStore = new CommandClassesStore(this, useExternalCommandClassesStorage);    
            }
        }

        #region Events

        /// <summary>
        /// The add and remove accessors are marked Synchronized, which for instance members locks
        /// on this object, so concurrent subscribe and unsubscribe calls cannot lose a handler; the
        /// callback method raises the event by reading the private delegate field directly.
        /// </summary>
        public event UnsolititedFrameReceivedEventHandler UnsolititedFrameReceived
        {
            [MethodImpl(MethodImplOptions.Synchronized)] 
            add
            {
                UnsolititedFrameReceivedFunc += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)] 
            remove
            {
                UnsolititedFrameReceivedFunc -= value;
            }
        }
        /// <summary>
        /// Backing delegate for UnsolititedFrameReceived; the default branch of the callback switch
        /// invokes it with the raw frame buffer when it is not null.
        /// </summary>
        private UnsolititedFrameReceivedEventHandler UnsolititedFrameReceivedFunc;

        /// <summary>
        /// Raised from APPLICATION_CONTROLLER_UPDATE frames with the NodeInfoReceived, NodeDeleted
        /// or NodeAdded status, each time with a freshly built DeviceInfo for the reported node.
        /// </summary>
        public event ControllerUpdatedEventHandler ControllerUpdated
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ControllerUpdatedFunc += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ControllerUpdatedFunc -= value;
            }
        }
        private ControllerUpdatedEventHandler ControllerUpdatedFunc;

        /// <summary>
        /// Raised for every ADD_NODE_TO_NETWORK, CREATE_NEW_PRIMARY_CONTROLLER, CONTROLLER_CHANGE
        /// and REMOVE_NODE_FROM_NETWORK callback frame, before the status is acted on, so
        /// subscribers also see statuses that the switch below ignores.
        /// </summary>
        public event NodeStatusChangedEventHandler NodeStatusChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                NodeStatusChangedFunc += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                NodeStatusChangedFunc -= value;
            }
        }
        private NodeStatusChangedEventHandler NodeStatusChangedFunc;

        /// <summary>
        /// Raised for REPLACE_FAILED_NODE callback frames; the last argument of the event args is
        /// true when the frame carried only one byte and the status had to be read from its first
        /// position.
        /// </summary>
        public event FailedNodeStatusChangedEventHandler FailedNodeStatusChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                FailedNodeStatusChangedFunc += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                FailedNodeStatusChangedFunc -= value;
            }
        }
        private FailedNodeStatusChangedEventHandler FailedNodeStatusChangedFunc;

        /// <summary>
        /// Raised for SET_LEARN_MODE callback frames longer than two bytes, carrying the learn mode
        /// status and the node id from the frame.
        /// </summary>
        public event LearnModeStatusChangedEventHandler LearnModeStatusChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                LearnModeStatusChangedFunc += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                LearnModeStatusChangedFunc -= value;
            }
        }
        private LearnModeStatusChangedEventHandler LearnModeStatusChangedFunc;

        #endregion

        #region Public properties
        /// <summary>
        /// Filled from the first response byte by GetSUCNodeID and also overwritten from
        /// APPLICATION_CONTROLLER_UPDATE frames with the NodeAdded status; no range check is
        /// applied.
        /// </summary>
        byte mSucNodeId;
        public byte SucNodeId
        {
            get { return mSucNodeId; }
            set { mSucNodeId = value; }
        }
        
        /// <summary>
        /// GetNodes replaces this list with a new instance instead of clearing it, so a reference a
        /// caller obtained earlier keeps the old contents; SetDefault clears the current instance
        /// in place and VerifyNodeInfo searches it.
        /// </summary>
        List<IDeviceInfo> mIncludedNodes = new List<IDeviceInfo>();
        public List<IDeviceInfo> IncludedNodes
        {
            get{return mIncludedNodes;}
            set { mIncludedNodes = value; }
        }
        
        /// <summary>
        /// Created by the public constructor when a session layer is given; GetNodes uses it to
        /// look up the supported command classes of each included node by id.
        /// </summary>
        CommandClassesStore mCommandClassesStore = null;
        public CommandClassesStore CommandClassesStore
        {
            get { return mCommandClassesStore; }
            set { mCommandClassesStore = value; }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Indicates the role of this unit in the network
        /// </summary>
        public ControllerRoles NetworkRole
        {
            get
            {
                ControllerRoles role = new ControllerRoles();
                // Starts with no role flags, so each flag below is added only when its capability
                // bit is set.
                role = 0;

                // Is this controller a secondary controller?
                if ((Capability & CONTROLLER_IS_SECONDARY) > 0)
                {
                    // Each test masks one of the single-bit constants; a Capability of 0x01, for
                    // example, yields only IsSecondary, because every other mask gives zero.
                    role |= ControllerRoles.IsSecondary;
                }

                // Is this a SUC?
                if ((Capability & SUC_ENABLED) > 0)
                {
                    role |= ControllerRoles.IsSucEnabled;
                }

                // Is this controller on another network?
                if ((Capability & ON_OTHER_NETWORK) > 0)
                {
                    role |= ControllerRoles.IsOnOtherNetwork;
                }

                // Is this controller the real primary?
                if ((Capability & CONTROLLER_IS_REAL_PRIMARY) > 0)
                {
                    role |= ControllerRoles.IsRealPrimary;
                }

                // Does the network have a SIS?
                if ((Capability & CONTROLLER_IS_SIS) > 0)
                {
                    role |= ControllerRoles.IsSisPresent;
                }

                // A SUC in a network with a SIS is the SIS itself
                if (((role & ControllerRoles.IsSucEnabled) > 0) &&
                    ((role & ControllerRoles.IsSisPresent) > 0))
                {
                    role |= ControllerRoles.IsSis;
                }

                // Not the SIS, not a SUC, but a SIS is present: inclusion controller
                if ((((role & ControllerRoles.IsSis) == 0) &&
                    ((role & ControllerRoles.IsSucEnabled) == 0)) &&
                    ((role & ControllerRoles.IsSisPresent) > 0))
                {
                    role |= ControllerRoles.IsInclusionController;
                }

                // Worked example: Capability 0x14 sets SUC_ENABLED (0x10) and CONTROLLER_IS_SIS
                // (0x04), giving IsSucEnabled and IsSisPresent, so IsSis is added and the
                // inclusion controller rule is skipped; Capability 0x04 alone gives IsSisPresent
                // without IsSucEnabled, so IsInclusionController is added instead.
                return role;
            }
        }
        
        /// <summary>
        /// Get the protocol information for a given node
        /// </summary>
        /// <param name="nodeId">Id of the node to get the protocol information on</param>
        /// <param name="checkIfVirtual">True to check whether the node is virtual</param>
        public IDeviceInfo GetProtocolInfo(byte nodeId, bool checkIfVirtual)
        {
            // Returns null when the support check fails; otherwise it returns a new DeviceInfo
            // even when the response is null or short, in which case only the fields that could be
            // filled are set.
            LogTopSession();
            IDeviceInfo deviceInfo = null;
            if (IsSupportedSerialApiCommand(GET_NODE_PROTOCOL_INFO, true))
            {
                deviceInfo = new DeviceInfo();
                byte[] data = SessionLayer.ExecuteRequest(GET_NODE_PROTOCOL_INFO, new[] { nodeId });
                if (data != null)
                {
                    // The response lays out capability, security, reserved, basic, generic and
                    // specific at offsets 0 to 5, so at least six bytes are needed; with a shorter
                    // response, Id and the class fields keep their DeviceInfo defaults while
                    // HomeId is still copied.
                    if (data.Length > 5)
                    {
                        deviceInfo.Id = nodeId;
                        deviceInfo.Capability = data[0];
                        deviceInfo.Security = data[1];
                        deviceInfo.Reserved = data[2];
                        deviceInfo.Basic = data[3];
                        deviceInfo.Generic = data[4];
                        deviceInfo.Specific = data[5];
                    }

                    deviceInfo.HomeId = HomeId;
                    // GetNodes passes false here and sets IsVirtual afterwards from the bridge
                    // virtual node mask, which avoids one extra IS_VIRTUAL_NODE round trip per
                    // node.
                    if (checkIfVirtual)
                    {
                        // Only the bridge controller library is asked about virtual nodes; for any
                        // other library the node is marked as not virtual without a request.
                        if (Version.Library == Libraries.BridgeController)
                        {
                            deviceInfo.IsVirtual = IsVirtualNode(nodeId);
                        }
                        else
                        {
                            deviceInfo.IsVirtual = false;
                        }
                    }
                }
            }
            return deviceInfo;
        }

        /// <summary>
        /// Get whether a operation node is virtual.
        /// Only Bridge Controllers can have virtual nodes.
        /// </summary>
        public bool IsVirtualNode(byte nodeId)
        {
            LogTopSession();
            bool isVirtual = false;
            if (IsSupportedSerialApiCommand(IS_VIRTUAL_NODE, true))
            {
                byte[] result = SessionLayer.ExecuteRequest(IS_VIRTUAL_NODE, new[] { nodeId });
                // Any nonzero first byte of the response counts as virtual.
                if (result[0] != 0x00)
                {
                    isVirtual = true;
                }
            }
            return isVirtual;
        }

        /// <summary>
        /// Add node to the Z-Wave network using network wide inclusion
        /// </summary>
        /// <returns>The slave device integrated into the network</returns>
        public IDeviceInfo AddNodeToNetworkWide()
        {
            LogTopSession();
            // waitForEvent tells the callback that a caller is blocked, so a NodeDone status
            // triggers the stop request; addedNode is cleared so an earlier inclusion's node is
            // not returned when this one fails before a node reports in.
            waitForEvent = true;
            addedNode = null;
            // The signal is reset before the request goes out, so a completion set by the callback
            // while the request is still being sent is not wiped out afterwards.
            ResetSignalResponseReceived();
            if (IsSupportedSerialApiCommand(ADD_NODE_TO_NETWORK, true))
            {
                // The payload is the inclusion mode byte followed by the session sequence number.
                SessionLayer.ExecuteRequest(ADD_NODE_TO_NETWORK, new[] { (byte)Mode.AddNodeAnyWide, SessionLayer.SequenceNumber });
            }
            // Blocks until the signal is set, normally by NodeAddedDoneCallback after NodeDone, by
            // NodeAddedFailedCallback after NodeAddFailed, or from outside through StopRequest;
            // when the support check fails no request is sent but the method still waits here.
            WaitOneSignalResponseReceived();
            waitForEvent = false;
            // Holds the node built by the callback from a NodeSlaveDone or NodeControllerDone
            // frame, or null when no such frame with enough data arrived.
            return addedNode;
        }

        /// <summary>
        /// Add node to the Z-Wave network
        /// </summary>
        /// <returns>The slave device integrated into the network</returns>
        public IDeviceInfo AddNodeToNetwork()
        {
            // Uses Mode.AddNodeAny; the overload below performs the actual inclusion sequence.
            return AddNodeToNetwork(Mode.AddNodeAny);
        }

        /// <summary>
        /// Add node to the Z-Wave network
        /// </summary>
        /// <returns>The slave device integrated into the network</returns>
        public IDeviceInfo AddNodeToNetwork(Mode mode)
        {
            LogTopSession();
            waitForEvent = true;
            addedNode = null;
            ResetSignalResponseReceived();
            if (IsSupportedSerialApiCommand(ADD_NODE_TO_NETWORK, true))
            {
                // Same request layout as AddNodeToNetworkWide, with the caller's mode byte in
                // place of the network-wide mode.
                SessionLayer.ExecuteRequest(ADD_NODE_TO_NETWORK, new[] { (byte)mode, SessionLayer.SequenceNumber });
            }
            WaitOneSignalResponseReceived();
            waitForEvent = false;
            return addedNode;
        }

        /// <summary>
        /// Remove node from the Z-Wave network
        /// </summary>
        /// <returns>The device removed from the network</returns>
        public IDeviceInfo RemoveNodeFromNetwork()
        {
            LogTopSession();
            waitForEvent = true;
            // removedNode is cleared so the result reflects only this removal; the callback fills
            // it with just the node id from a NodeLearnReady, NodeFound, NodeSlaveDone or
            // NodeControllerDone frame.
            removedNode = null;
            ResetSignalResponseReceived();
            if (IsSupportedSerialApiCommand(REMOVE_NODE_FROM_NETWORK, true))
            {
                SessionLayer.ExecuteRequest(REMOVE_NODE_FROM_NETWORK, new[] { (byte)Mode.RemoveNodeAny, SessionLayer.SequenceNumber });
            }
            // Released after the callback has sent the stop request for a NodeDone or
            // NodeAddFailed status, or by StopRequest.
            WaitOneSignalResponseReceived();
            waitForEvent = false;
            return removedNode;
        }

        /// <summary>
        /// Request information on the requested node. Either device class or command classes. Not both.
        /// </summary>
        /// <param name="nodeId">NodeId for the node to get Device class or Command classes on</param>
        /// <returns>The requested device</returns>
        public IDeviceInfo RequestNodeInfo(byte nodeId)
        {
            LogTopSession();
            waitForEvent = true;
            // The flag lets the RequestedNodeInfoReceived and ActionAborted callbacks know a
            // caller is waiting, so they set the signal and clear the flag; a node info frame that
            // arrives without the flag set updates requestedNode but releases nothing.
            isNodeInfoRequested = true;
            ResetSignalResponseReceived();
            if (IsSupportedSerialApiCommand(REQUEST_NODE_INFO, true))
            {
                SessionLayer.ExecuteRequest(REQUEST_NODE_INFO, new[] { nodeId });
            }
            WaitOneSignalResponseReceived();
            waitForEvent = false;
            // requestedNode is set by the callback from the RequestedNodeInfoReceived frame, or
            // set to null when the controller reports ActionAborted while the request is pending.
            return requestedNode;
        }

        /// <summary>
        /// Execute PrimaryControllerChange
        /// </summary>
        /// <param name="controllerChangeMode">Mode of the controller change</param>
        public void ControllerChange(ControllerChangeMode controllerChangeMode)
        {
            LogTopSession();
            waitForEvent = true;
            //Blocking function waiting for the transmit to be successfull done.
            ResetSignalResponseReceived();
            // CONTROLLER_CHANGE callbacks are handled in the same branch as ADD_NODE_TO_NETWORK,
            // so this wait ends through the same NodeDone and NodeAddFailed paths, or through
            // StopRequest.
            if (IsSupportedSerialApiCommand(CONTROLLER_CHANGE, true))
            {
                SessionLayer.ExecuteRequest(CONTROLLER_CHANGE, new[] { (byte)controllerChangeMode, SessionLayer.SequenceNumber });
            }
            WaitOneSignalResponseReceived();
            waitForEvent = false;
        }

        /// <summary>
        /// Enable learn mode to add a new device that additionally has its final NodeID assigned
        /// </summary>
        /// <param name="learnMode">True to turn on learn mode, false to turn off</param>
        public override LearnMode SetLearnMode(bool learnMode)
        {
            LogTopSession();

            if ((IsSupportedSerialApiCommand(SET_LEARN_MODE, true)))
            {
                // Enabling blocks until a callback reports LearnMode.Done or LearnMode.Failed;
                // disabling sends only the mode byte and returns at once without waiting.
                if (learnMode)
                {
                    waitForEvent = true;
                    ResetSignalResponseReceived();
                    // ExecuteNonRequest does not read a response here; the outcome arrives as a
                    // SET_LEARN_MODE callback, which stores learnModeResult before setting the
                    // signal.
                    SessionLayer.ExecuteNonRequest(SET_LEARN_MODE, new byte[] { Convert.ToByte(learnMode), SessionLayer.SequenceNumber });
                    WaitOneSignalResponseReceived();
                }
                else
                {
                    SessionLayer.ExecuteNonRequest(SET_LEARN_MODE, new byte[] { Convert.ToByte(learnMode) });
                }
            }
            // Cleared on every path, including when the support check fails and nothing was sent.
            waitForEvent = false;
            // When learn mode is switched off, or the command is not supported, no callback
            // updates the field, so this returns whatever value the last learn mode callback
            // stored.
            return learnModeResult;
        }

        /// <summary>
        /// Get the controller capabilities
        /// </summary>
        public void GetControllerCapabilities()
        {
            LogTopSession();
            // No support check is made; the first response byte becomes Capability, which
            // NetworkRole decodes, and SetSelfAsSUC calls this so the roles reflect a new SUC
            // state.
            byte[] data = SessionLayer.ExecuteRequest(GET_CONTROLLER_CAPABILITIES, null);
            Capability = data[0];
        }

        /// <summary>
        /// Send replication data to the specified node.
        /// </summary>
        /// <param name="destNodeID">The destination node id.</param>
        /// <param name="data">The data to send to the specified node.</param>
        /// <param name="txOptions">Tranmission configuration.</param>
        /// <returns>Z-Wave returned values.</returns>
        public TransmitStatuses ReplicationSend(byte destNodeID, byte[] data, TransmitOptions txOptions)
        {
            LogTopSession();
            // The result of the support check is not used; the request below is sent either way.
            IsSupportedSerialApiCommand(REPLICATION_SEND_DATA, true);
            // Layout is destination, data length, the data bytes, transmit options and sequence
            // number; for three data bytes the array is seven long: [dest, 3, d0, d1, d2, tx,
            // seq], so the last two slots are addressed from the end.
            byte[] bytes = new byte[data.Length + 4];
            bytes[0] = destNodeID;
            bytes[1] = (byte)data.Length;
            for (int i = 0; i < data.Length; i++)
            {
                bytes[i + 2] = data[i];
            }
            bytes[bytes.Length-2] = (byte)txOptions;
            bytes[bytes.Length - 1] = SessionLayer.SequenceNumber;

            // Expects two frames, the direct response and then the callback; the transmit status
            // is the second byte of the callback frame, and any other shape of reply is reported
            // as NoAck.
            List<byte[]> ack = SessionLayer.ExecuteRequest(REPLICATION_SEND_DATA, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, bytes);
            if ((ack.Count == 2) && (ack[1].Length > 1))
            {
                return (TransmitStatuses)ack[1][1];
            }
            else
            {
                return TransmitStatuses.NoAck;
            }
        }

        /// <summary>
        /// Notify the protocol that the replication command is complete
        /// </summary>
        public void ReplicationReceiveComplete()
        {
            LogTopSession();
            // Sends an empty payload and reads no response.
            SessionLayer.ExecuteNonRequest(REPLICATION_RECEIVE_COMPLETE, new byte[0]);
        }

        /// <summary>
        /// Configures the first return route.
        /// <param name="srcNodeId">
        /// The NodeID of the assigned node, that the specified node will have a return route to.
        /// </param>
        /// <param name="destNodeId">The target node.</param>
        /// </summary>
        public TransmitStatuses AssignReturnRoute(byte srcNodeId, byte destNodeId)
        {
            LogTopSession();
            if (IsSupportedSerialApiCommand(ASSIGN_RETURN_ROUTE, true))
            {
                // Payload is the source node, the destination node and the sequence number; two
                // frames are expected and the status is the second byte of the second one.
                var res = SessionLayer.ExecuteRequest(ASSIGN_RETURN_ROUTE, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, new byte[] { srcNodeId, destNodeId, SessionLayer.SequenceNumber });
                if ((res.Count == 2) && (res[1] != null) && (res[1].Length > 1))
                {
                    return (TransmitStatuses)res[1][1];
                }
                else
                {
                    // Unlike ReplicationSend, which falls back to NoAck, a malformed reply here
                    // raises an exception, and so does a failed support check below.
                    throw new InvalidResponseSerialApiException();
                }
            }
            else
            {
                throw new NotSupportedCommandSerialApiException();
            }
        }

        /// <summary>
        /// Create a new primary controller
        /// </summary>
        /// <param name="mode">Mode to change the controller</param>
        public void CreateNewPrimaryCtrl(CreateNewPrimaryControllerMode mode)
        {
            LogTopSession();
            waitForEvent = true;
            ResetSignalResponseReceived();
            // CREATE_NEW_PRIMARY_CONTROLLER callbacks share the ADD_NODE_TO_NETWORK branch of the
            // callback switch, so the wait below ends through the same NodeDone and NodeAddFailed
            // handling or through StopRequest.
            if (IsSupportedSerialApiCommand(CREATE_NEW_PRIMARY_CONTROLLER, true))
            {
                SessionLayer.ExecuteRequest(CREATE_NEW_PRIMARY_CONTROLLER, new[] { (byte)mode, SessionLayer.SequenceNumber });
            }
            WaitOneSignalResponseReceived();
            waitForEvent = false;
        }

        /// <summary>
        /// Deletes the return routes of a node
        /// </summary>
        /// <param name="srcNodeId">The node id to delete the return route</param>
        public TransmitStatuses DeleteReturnRoute(byte srcNodeId)
        {
            LogTopSession();
            if (IsSupportedSerialApiCommand(DELETE_RETURN_ROUTE, true))
            {
                // Same two-frame exchange as AssignReturnRoute with only the source node and
                // sequence number in the payload, and the same exceptions for an unsupported
                // command or a malformed reply.
                var res = SessionLayer.ExecuteRequest(DELETE_RETURN_ROUTE, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, new byte[] { srcNodeId, SessionLayer.SequenceNumber });
                if ((res.Count == 2) && (res[1] != null) && (res[1].Length > 1))
                {
                    return (TransmitStatuses)res[1][1];
                }
                else
                {
                    throw new InvalidResponseSerialApiException();
                }
            }
            else
            {
                throw new NotSupportedCommandSerialApiException();
            }
        }

        /// <summary>
        /// Remove failed node
        /// </summary>
        /// <param name="nodeId">Node id to move</param>
        public FailedNodeStatus RemoveFailedNodeID(byte nodeId)
        {
            LogTopSession();

            // Failed is returned when the command is not supported or the reply is not two frames
            // with a status byte; no exception is thrown in those cases.
            FailedNodeStatus res = FailedNodeStatus.Failed;
            if (IsSupportedSerialApiCommand(REMOVE_FAILED_NODE_ID, true))
            {
                var data = SessionLayer.ExecuteRequest(REMOVE_FAILED_NODE_ID, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, new byte[] { nodeId, SessionLayer.SequenceNumber });
                if ((data.Count == 2) && (data[1] != null) && (data[1].Length > 1))
                {
                    res = (FailedNodeStatus)(data[1][1]);
                }
            }
            return res;
        }

        /// <summary>
        /// Test whether a failed node id on the controller
        /// </summary>
        /// <param name="nodeId">Node id to check</param>
        public bool IsFailedNode(byte nodeId)
        {
            LogTopSession();
            bool failed = false;
            if (IsSupportedSerialApiCommand(IS_FAILED_NODE_ID, true))
            {
                byte[] data = SessionLayer.ExecuteRequest(IS_FAILED_NODE_ID, new byte[] { nodeId });
                if ((data != null) && (data.Length > 0))
                {
                    // Only an exact 0x01 counts as failed, whereas IsVirtualNode accepts any
                    // nonzero byte; an empty or null response also yields false.
                    if (data[0] == 0x01)
                    {
                        failed = true;
                    }
                }
            }
            return failed;
        }

        /// <summary>
        /// Test whether the controller is the first controller, in the Z-Wave network
        /// </summary>
        public void IsPrimaryController()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        /// <summary>
        /// Replace failed node
        /// </summary>
        /// <param name="nodeId">Node id to replace</param>
        public IDeviceInfo ReplaceFailedNode(byte nodeId)
        {
            LogTopSession();
            
            waitForEvent = true;
            // The result is created up front with the requested id, because the
            // REPLACE_FAILED_NODE callback only reports a status and never fills addedNode; the
            // method therefore returns an object with just the id set, unless add-node callbacks
            // replace it while waiting.
            addedNode = new DeviceInfo();
            addedNode.Id = nodeId;
            ResetSignalResponseReceived();
            
            if (IsSupportedSerialApiCommand(REPLACE_FAILED_NODE, true))
            {
                SessionLayer.ExecuteRequest(REPLACE_FAILED_NODE, new[] { nodeId, SessionLayer.SequenceNumber });
            }
            
            // Released when the callback sees FailReplaceDone or FailReplaceFailed, or by
            // StopRequest.
            WaitOneSignalResponseReceived();
            waitForEvent = false;
            return addedNode;
        }

        /// <summary>
        /// Get the number of neighbors of a node
        /// </summary>
        public void GetNeighborCount()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        /// <summary>
        /// Test whether two nodes are neighbours
        /// </summary>
        public void AreNodesNeighbours()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        /// <summary>
        /// Asks a node to update its neighbor list
        /// </summary>
        /// <param name="nodeId">Node id to update</param>
        /// <returns>Result of the neighbor update</returns>
        public RequestNeighborUpdateStatuses RequestNodeNeighborUpdate(byte nodeId)
        {
            LogTopSession();
            // No support check and no waitForEvent flag are used; the REQUEST_NEIGHBOR_UPDATE
            // callback stores Done or Failed in mRequestNodeNeighborUpdateResult before setting
            // the signal.
            ResetSignalResponseReceived();
            SessionLayer.ExecuteRequest(REQUEST_NEIGHBOR_UPDATE, new byte[] { nodeId, SessionLayer.SequenceNumber });
            WaitOneSignalResponseReceived();
            // A callback frame that is not two bytes long sets the signal without touching the
            // stored status, so the result from an earlier update can be returned here.
            return mRequestNodeNeighborUpdateResult;
        }

        /// <summary>
        /// Asks a node to update its neighbor list, limited to the nodes in the node mask
        /// </summary>
        /// <param name="nodeId">Node id to update</param>
        /// <param name="nodeMask">Mask of the nodes to use</param>
        /// <returns>The resulting neighbor mask</returns>
        public byte[] RequestNodeNeighborUpdateMR(byte nodeId, byte[] nodeMask)
        {
            LogTopSession();
            // The neighbor mask returned is 29 bytes; it stays with no bits set unless the
            // controller reports Done.
            byte[] neighbors = new byte[29];
            // Request layout is node id, 29 mask bytes and the sequence number in the last slot,
            // 31 bytes in all.
            byte[] request = new byte[31];
            request[0] = nodeId;
            for (int i = 1; i < request.Length - 1; i++)
            {
                // Mask bytes beyond the 29 slots are ignored and missing ones become zero; a
                // two-byte mask fills request[1] and request[2], leaves request[3] through
                // request[29] at zero, and the sequence number goes into request[30].
                if (i <= nodeMask.Length)
                {
                    request[i] = nodeMask[i - 1];
                }
                else
                {
                    request[i] = 0;
                }
            }
            request[30] = SessionLayer.SequenceNumber;
            if (IsSupportedSerialApiCommand(REQUEST_NEIGHBOR_UPDATE_MR, true))
            {
                // Three frames are expected, and this call passes its own fixed timeout instead of
                // SessionLayer.RequestTimeout; the third frame carries the status at index 1 and
                // the neighbor bytes from index 2 on.
                List<byte[]> res = SessionLayer.ExecuteRequest(REQUEST_NEIGHBOR_UPDATE_MR, 3, 162400, request);
                if ((res.Count == 3) && (res[2] != null) && (res[2].Length > 1))
                {
                    if (res[2][1] == (byte)RequestNeighborUpdateStatuses.Done)
                    {
                        byte[] frame = res[2];
                        for (int j = 0; j < neighbors.Length; j++)
                        {
                            // Copies at most as many bytes as the frame holds after its two header
                            // bytes; a 10-byte frame fills neighbors[0] to neighbors[7] from
                            // frame[2] to frame[9] and leaves the rest zero.
                            if (j < frame.Length - 2)
                            {
                                neighbors[j] = frame[j + 2];
                            }
                        }
                    }
                }
                else
                {
                    throw new InvalidResponseSerialApiException();
                }
            }
            else
            {
                throw new NotSupportedCommandSerialApiException();
            }
            return neighbors;
        }

        /// <summary>
        /// Gets the routing information of a node
        /// </summary>
        /// <param name="nodeId">Node id to get the routing information on</param>
        /// <param name="removeBad">Remove bad links</param>
        /// <param name="removeNonReps">Remove non repeaters</param>
        /// <returns>Routing information</returns>
        public byte[] GetRoutingInfo(byte nodeId, byte removeBad, byte removeNonReps)
        {
            LogTopSession();
            // The raw response bytes are returned unparsed and no support check is made.
            return SessionLayer.ExecuteRequest(GET_ROUTING_TABLE_LINE, new byte[] { nodeId, removeBad, removeNonReps, SessionLayer.SequenceNumber });
        }

        /// <summary>
        /// Sets the routing information of a node
        /// </summary>
        /// <param name="nodeId">Node id to set the routing information on</param>
        /// <param name="nodeMask">Mask of the neighbor nodes</param>
        /// <returns>True when the controller accepted the routing information</returns>
        public bool SetRoutingInfo(byte nodeId, byte[] nodeMask)
        {
            LogTopSession();
            bool result = false;
            // Request layout is node id followed by 29 mask bytes, 30 in all, with no sequence
            // number; shorter masks are padded with zero and longer ones cut to 29 bytes as in
            // RequestNodeNeighborUpdateMR.
            byte[] request = new byte[30];
            request[0] = nodeId;
            for (int i = 1; i < request.Length; i++)
            {
                if (i <= nodeMask.Length)
                {
                    request[i] = nodeMask[i - 1];
                }
                else
                {
                    request[i] = 0;
                }
            }
            byte[] data = SessionLayer.ExecuteRequest(SET_ROUTING_INFO, request);
            // Success here is a first response byte of 0x00, the opposite of EnableSUC, where any
            // nonzero byte means success.
            if ((data.Length > 0) && (data[0] == 0x00))
            {
                result = true;
            }
            return result;
        }

        /// <summary>
        /// Gets the node IDs attached to the controller.
        /// </summary>
        /// <returns>List of nodes attached to the controller.</returns>
        public List<IDeviceInfo> GetNodes()
        {
            // For a slave API the list stays empty; otherwise the init data is read as a node
            // bitmask whose length is at data[2] and whose bytes start at data[3].
            IncludedNodes = new List<IDeviceInfo>();
            byte[] data = SerialApiInitData();
            if (!IsSlaveApi)
            {
                NodeMask virtualNode = GetVirtualNodes();
                // i counts node ids across all mask bytes and is incremented before each bit is
                // tested, so bit k of mask byte j stands for node j*8+k+1.
                byte i = 0;
                byte initNodeMaskLen = data[2];
                for (int j = 0; j < initNodeMaskLen; j++)
                {
                    byte initNodeMask = data[3 + j];
                    for (byte k = 0; k < 8; k++)
                    {
                        i = (byte)(i + 1);
                        // Shift binds tighter than &, so this tests bit k of the mask byte; with
                        // data[3] = 0x05, bits 0 and 2 are set and nodes 1 and 3 are added.
                        if ((byte)(initNodeMask & 1 << k) > 0)
                        {
                            // Each set bit costs one GET_NODE_PROTOCOL_INFO round trip; virtual
                            // status is taken from the mask read once before the loop rather than
                            // queried per node.
                            IDeviceInfo dis = GetProtocolInfo(i, false);
                            dis.SupportedCommandClasses = this.CommandClassesStore.CmdClasses(dis.Id);
                            dis.IsVirtual = virtualNode.Get(i);
                            IncludedNodes.Add(dis);
                        }
                    }
                }
            }
            return IncludedNodes;
        }

        /// <summary>
        /// Get the virtual nodes.
        /// Only a controller working in bridge mode can have virtual nodes attached.
        /// </summary>
        /// <returns>Virtual nodes</returns>
        private NodeMask GetVirtualNodes()
        {
            LogTopSession();
            NodeMask virtualNodes;
            // Only the bridge controller library is asked; any other library gets an empty
            // NodeMask, so GetNodes marks every node as not virtual.
            if (Version.Library == Libraries.BridgeController)
            {
                byte[] data = null;
                if (IsSupportedSerialApiCommand(GET_VIRTUAL_NODES, true))
                {
                    data = SessionLayer.ExecuteRequest(GET_VIRTUAL_NODES, null);
                }
                virtualNodes = new NodeMask(data);
            }
            else
            {
                virtualNodes = new NodeMask();
            }
            return virtualNodes;
        }
        #endregion

        /// <summary>
        /// Stop an incomplete Z-Wave network management process
        /// </summary>
        /// <param name="commandType">The function that will be stopped</param>
        public void StopRequest(byte commandType)
        {
            LogTopSession();
            // The signal is set before the stop is sent, so a thread blocked in one of the waiting
            // methods returns; that method then clears waitForEvent itself after its wait.
            SetSignalResponseReceived();
            // Each stop is sent with ExecuteNonRequest and no response is read; a command type not
            // listed here only sets the signal and sends nothing.
            switch (commandType)
            {
                case ADD_NODE_TO_NETWORK:
                    SessionLayer.ExecuteNonRequest(ADD_NODE_TO_NETWORK, new byte[] { Convert.ToByte(Mode.StopAddNode) });
                    break;
                case CONTROLLER_CHANGE:
                    SessionLayer.ExecuteNonRequest(CONTROLLER_CHANGE, new byte[] { Convert.ToByte(ControllerChangeMode.Stop) });
                    break;
                case SET_LEARN_MODE:
                    SessionLayer.ExecuteNonRequest(SET_LEARN_MODE, new byte[] { Convert.ToByte(LearnMode.Disable) });
                    break;
                case REMOVE_NODE_FROM_NETWORK:
                    SessionLayer.ExecuteNonRequest(REMOVE_NODE_FROM_NETWORK, new byte[] { Convert.ToByte(Mode.StopRemoveNode) });
                    break;
                case CREATE_NEW_PRIMARY_CONTROLLER:
                    SessionLayer.ExecuteNonRequest(CREATE_NEW_PRIMARY_CONTROLLER, new byte[] { Convert.ToByte(Mode.StopAddNode) });
                    break;
            }
        }


        
        /// <summary>
        /// Returns whether a programming device is a Static Update Controller
        /// </summary>
        public virtual bool VerifyNodeInfo()
        {
            // Depends on IncludedNodes having been filled by GetNodes; with an empty list, or when
            // this controller's Id is not in it, the result is false.
            bool _res = false;

            Memory.GetId();

            //Iterate through the list of nodes
            foreach(IDeviceInfo _node in IncludedNodes)
            {
                if (_node.Id == Id)
                {
                    if (_node.Generic == (byte)GenericDevices.Instance.GENERIC_TYPE_STATIC_CONTROLLER.Key)
                    {
                        // The comparison is less-or-equal, so any specific type whose key is
                        // numerically at or below the static update controller key counts as a
                        // match.
                        if (_node.Specific <= (byte)GenericDevices.Instance.GENERIC_TYPE_STATIC_CONTROLLER.FindSpecificByName(GenericDevices.SpecificDeviceTypes.CTRL_AV_StaticUpdateController).Key)
                        {
                            _res = true;
                            break;
                        }
                    }
                }
            }
            return _res;
        }

        #region Private methods

        /// <summary>
        /// Configures the controller to enable Static Update Controller function. (SUC)
        /// </summary>
        /// <param name="enable">True to enable the SUC, false to disable</param>
        /// <param name="capabilities">Controller capabilities</param>
        /// <returns>True when successfully enabling/disabling the SUC</returns>
        public bool EnableSUC(bool enable, byte capabilities)
        {
            LogTopSession();
            if (IsSupportedSerialApiCommand(ENABLE_SUC, true))
            {
                // Payload is the enable flag as one byte and the capabilities byte; any nonzero
                // first response byte counts as success, and an unsupported command or empty
                // response yields false.
                byte[] data = SessionLayer.ExecuteRequest(ENABLE_SUC, new byte[] {Convert.ToByte(enable), capabilities} );
                if (data.Length > 0)
                {
                    if (data[0] != 0x00)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        ///<summary>
        ///Clear Z-Wave NVM content and set Z-Wave controller to factory default Z-Wave identity
        ///</summary>
        public override void SetDefault()
        {          
            LogTopSession();
            if (IsSupportedSerialApiCommand(SET_SERIAL_API_TO_DEFAULT, true))
            {
                // An exception from the reset request is written to the debug output and not
                // rethrown, so IncludedNodes is cleared even when the request failed; when the
                // command is not supported the list is left as it is.
                try
                {
                    SessionLayer.ExecuteRequest(SET_SERIAL_API_TO_DEFAULT, new[] { SessionLayer.SequenceNumber });
                }
                catch(Exception e)
                {
                    Tools._writeDebugDiagnosticMessage(e.Message, true, true);
                }
                IncludedNodes.Clear();
            }
        }

        // SUC //////////////////////////////////////////////////////////////////////////////////////////////
        // IMPLEMENTS HIGH LEVEL SDK SPECIFIED API'S

        /// <summary>
        /// Configures the controller to enable Static Update Controller function. (SUC)
        /// </summary>
        /// <param name="sucState">True to enable the SUC, false to disable</param>
        /// <returns>True when successfully enabling/disabling the SUC</returns>
        public bool SetSelfAsSUC(bool sucState, byte capabilities)
        {
            LogTopSession();
            if (IsSupportedSerialApiCommand(SET_SUC_NODE_ID, true))
            {
                // Passing the controller's own Id makes SetSUCNodeID take its single-response
                // path, which reports SucSelfCalled only for a response byte of 0x01; Capability
                // is then reread so NetworkRole reflects the change.
                if (SetSUCNodeID(Id, sucState, TransmitOptions.None, capabilities) == SetSucReturnValue.SucSelfCalled)
                {
                    GetControllerCapabilities();
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Gets the SUC NodeID.
        /// </summary>
        public void GetSUCNodeID()
        {
            LogTopSession();
            // No support check is made; the first response byte is taken as the SUC node id.
            byte[] data = SessionLayer.ExecuteRequest(GET_SUC_NODE_ID, null);
            SucNodeId = data[0];
        }

        /// <summary>
        /// Configures the controller to enable or disable Static Update Controller function (SUC)
        /// </summary>
        /// <param name="nodeId">Node id to update</param>
        /// <param name="sucState">True to enable the SUC, false to disable</param>
        /// <param name="txOptions">Tranmission configuration </param>
        /// <param name="capabilities">Controller capabilities</param>
        /// <returns>Updated status value</returns>
        public SetSucReturnValue SetSUCNodeID(byte nodeId, bool sucState, TransmitOptions txOptions, byte capabilities)
        {
            LogTopSession();
            // The initial Success is returned whenever no status could be read, which includes a
            // failed support check and a reply that is not two frames.
            SetSucReturnValue status = SetSucReturnValue.Success;
            if (IsSupportedSerialApiCommand(SET_SUC_NODE_ID, true))
            {
                // Another node gets a two-frame exchange whose status is the second byte of the
                // callback frame; the controller's own id gets a single response whose first byte
                // 0x01 maps to SucSelfCalled.
                if (Id != nodeId)
                {
                    List<byte[]> data = SessionLayer.ExecuteRequest(SET_SUC_NODE_ID, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds,
                        new byte[] {
                        nodeId,
                        Convert.ToByte(sucState),
                        (byte)txOptions,
                        capabilities,
                        SessionLayer.SequenceNumber });
                    if ((data.Count == 2) && (data[1] != null) && (data[1].Length > 1))
                    {
                        status = (SetSucReturnValue)data[1][1];
                    }
                }
                else
                {
                    byte[] data = SessionLayer.ExecuteRequest(SET_SUC_NODE_ID,
                        new byte[] {
                        nodeId,
                        Convert.ToByte(sucState),
                        (byte)txOptions,
                        capabilities,
                        SessionLayer.SequenceNumber });

                    // Interpret result
                    if ((data != null) && (data.Length > 0))
                    {
                        if (data[0] == 0x01)
                        {
                            status = SetSucReturnValue.SucSelfCalled;
                        }
                    }
                }
            }
            return status;
        }

        /// <summary>
        /// Asks a node to update the static route IDs.
        /// </summary>
        /// <param name="nodeId">The node id to send the request to.</param>
        /// <param name="txOptions">Tranmission configuration.</param>
        public TransmitStatuses SendSUCID(byte nodeId, TransmitOptions txOptions)
        {
            LogTopSession();
            // The support check result is not used; the request is sent either way and a reply
            // that is not two frames with a status byte is reported as NoAck.
            IsSupportedSerialApiCommand(SEND_SUC_ID, true);
            List<byte[]> res = SessionLayer.ExecuteRequest(SEND_SUC_ID, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, new byte[] { nodeId, (byte)txOptions, SessionLayer.SequenceNumber });
            if ((res.Count == 2) && (res[1].Length > 1))
            {
                return (TransmitStatuses)res[1][1];
            }
            return TransmitStatuses.NoAck;
        }

        /// <summary>
        /// Asks a node to delete all its return routes, and adds a return route to the SUC.
        /// </summary>
        /// <param name="srcNodeId">Node id for the node to use.</param>
        public TransmitStatuses AssignSUCReturnRoute(byte srcNodeId)
        {
            LogTopSession();
            // As in SendSUCID, the request is sent regardless of the support check, and NoAck is
            // the fallback when the two-frame reply is missing.
            IsSupportedSerialApiCommand(SET_SUC_RETURN_ROUTE, true);
            List<byte[]> res = SessionLayer.ExecuteRequest(SET_SUC_RETURN_ROUTE, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, 
                new byte[] { srcNodeId, SessionLayer.SequenceNumber });
            if ((res.Count == 2) && (res[1].Length > 1))
            {
                return (TransmitStatuses)res[1][1];
            }
            return TransmitStatuses.NoAck;
        }

        /// <summary>
        /// Asks a node to delete all SUC return routes.
        /// </summary>
        /// <param name="nodeId">Node to send the request to.</param>
        public TransmitStatuses DeleteSUCReturnRoute(byte nodeId)
        {
            LogTopSession();
            // Same two-frame pattern as AssignSUCReturnRoute, with the node id and sequence number
            // as payload and NoAck as the fallback.
            IsSupportedSerialApiCommand(DELETE_SUC_RETURN_ROUTE, true);
            List<byte[]> res = SessionLayer.ExecuteRequest(DELETE_SUC_RETURN_ROUTE, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds,
                new byte[] { nodeId, SessionLayer.SequenceNumber });
            if ((res.Count == 2) && (res[1].Length > 1))
            {
                return (TransmitStatuses)res[1][1];
            }
            return TransmitStatuses.NoAck;
        }
        #endregion

        #region Session Callback

        /// <summary>
        /// This function is called by baseHalSessionLayer_OnResponseReceived in the baseDevice base class. Any serial api 
        /// class that transmits data to a node these call backs are for the receiving nodes.
        /// </summary>
        protected override void OnSessionLayerResponseReceivedCustomActions(ResponseReceivedEventArgs args)
        {
            // Runs on the thread that delivers responses; it decodes callback frames by command
            // type, updates the result fields read by the waiting methods, raises events and sets
            // the signal those methods block on.
            switch ((uint)args.CommandType)
            {
                case ADD_NODE_TO_NETWORK:
                case CREATE_NEW_PRIMARY_CONTROLLER:
                case CONTROLLER_CHANGE:
                    {
                        // These frames carry the status at Data[1], the node id at Data[2], a
                        // length at Data[3], then the basic, generic and specific classes at
                        // Data[4] to Data[6] and the command classes from Data[7] on.
                        byte nodeId = args.Data[2];
                        NodeStatuses nodeAddStatus = (NodeStatuses)args.Data[1];
                        if (NodeStatusChangedFunc != null)
                        {
                            NodeStatusChangedFunc(new NodeStatusChangedEventArgs(args.Data, nodeId, (CommandTypes)args.CommandType, (NodeStatuses)nodeAddStatus));
                        }

                        switch (nodeAddStatus)
                        {
                            case NodeStatuses.NodeSlaveDone:
                            case NodeStatuses.NodeControllerDone:
                                // Data[3] must be at least 3 so the three device class bytes are
                                // announced before they are read.
                                if ((args.Data.Length >= 4) && (args.Data[3] >= 3))
                                {
                                    addedNode = new DeviceInfo();
                                    addedNode.Id = nodeId;
                                    addedNode.Capability = 0;
                                    addedNode.Security = 0;
                                    addedNode.Reserved = 0;
                                    addedNode.Basic = args.Data[4];
                                    addedNode.Generic = args.Data[5];
                                    addedNode.Specific = args.Data[6];
                                    // NodeSlaveDone marks the new node as a slave API device;
                                    // NodeControllerDone marks it as a controller.
                                    if (nodeAddStatus == NodeStatuses.NodeSlaveDone)
                                    {
                                        addedNode.IsSlaveApi = true;
                                    }
                                    else
                                    {
                                        addedNode.IsSlaveApi = false;
                                    }
                                    // Everything after the first seven bytes is a command class
                                    // list; a 10-byte frame yields three classes, Data[7] to
                                    // Data[9].
                                    if ((args.Data.Length - 7) > 0)
                                    {
                                        addedNode.SupportedCommandClasses = new byte[(args.Data.Length - 7)];
                                        for (int i = 0; i < addedNode.SupportedCommandClasses.Length; i++)
                                        {
                                            addedNode.SupportedCommandClasses[i] = args.Data[i + 7];
                                        }
                                    }
                                }
                                break;
                            case NodeStatuses.NodeAddFailed:
                            {
                                // Run asynchronously so the response thread is not blocked.
                                NodeAddedDelegate asyncDoneDelegate = new NodeAddedDelegate(this.NodeAddedFailed);
                                // BeginInvoke runs the stop request on a thread-pool thread and
                                // passes true as AsyncState; NodeAddedFailedCallback checks that
                                // value before setting the signal.
                                asyncDoneDelegate.BeginInvoke(this.NodeAddedFailedCallback, true);
                            }
                            break;
                            case NodeStatuses.NodeDone:
                                // NodeDone is acted on only while a caller is waiting; clearing
                                // the flag right away keeps a repeated NodeDone from sending a
                                // second stop.
                                if (waitForEvent)
                                {
                                    waitForEvent = false;
                                    // Run asynchronously so the response thread is not blocked.
                                    NodeAddedDelegate asyncDoneDelegate = new NodeAddedDelegate(this.NodeAddedDone);
                                    asyncDoneDelegate.BeginInvoke(this.NodeAddedDoneCallback, true);
                                }
                                break;
                            case NodeStatuses.NodeProtocolDone:
                            {
                                // Run asynchronously so the response thread is not blocked.
                                NodeAddedDelegate asyncDoneDelegate = new NodeAddedDelegate(this.NodeAddedProtocolDone);
                                // The stop is sent after the protocol part, but its callback does
                                // not set the signal, so the waiting caller keeps blocking until
                                // NodeDone, a failure or StopRequest.
                                asyncDoneDelegate.BeginInvoke(this.NodeAddedProtocolDoneCallback, true);
                            }
                            break;
                        }
                    }
                    break;

                //REMOVE_NODE_FROM_NETWORK: operations result in events
                case REMOVE_NODE_FROM_NETWORK:
                    {
                        // Removal frames carry the status at Data[1] and the node id at Data[2];
                        // the status event is raised with node id 0.
                        NodeStatuses nodeAddStatus = (NodeStatuses)args.Data[1];
                        if (NodeStatusChangedFunc != null)
                        {
                            NodeStatusChangedFunc(new NodeStatusChangedEventArgs(args.Data, 0, (CommandTypes)args.CommandType, nodeAddStatus));
                        }
                        switch (nodeAddStatus)
                        {
                            case NodeStatuses.NodeProtocolDone:
                                break;
                            case NodeStatuses.NodeLearnReady:
                            case NodeStatuses.NodeFound:
                            case NodeStatuses.NodeSlaveDone:
                            case NodeStatuses.NodeControllerDone:
                                // Finding a node resets the counter, so up to two stop requests
                                // may be sent for the done or failed reports that follow it.
                                NodeStopSendCounter = 0;
                                byte tmpNodeId = args.Data[2];
                                removedNode = new DeviceInfo();
                                removedNode.Id = tmpNodeId;
                                break;
                            case NodeStatuses.NodeDone:
                                // Done may be reported more than once; the counter caps the stop
                                // requests at two per reset. Three NodeDone frames take the
                                // counter from 0 to 1 and 1 to 2, each sending a stop and setting
                                // the signal; the third is ignored.
                                if (NodeStopSendCounter < 2)
                                {
                                    NodeStopSendCounter++;
                                    NodeRemovedDelegate asyncDoneDelegate = new NodeRemovedDelegate(this.NodeRemovedDone);
                                    IAsyncResult res = asyncDoneDelegate.BeginInvoke(null, true);
                                    // EndInvoke blocks until the stop request has been sent, so in
                                    // this branch the stop completes before the signal releases
                                    // RemoveNodeFromNetwork.
                                    asyncDoneDelegate.EndInvoke(res);
                                    SetSignalResponseReceived();
                                }
                                break;
                            case NodeStatuses.NodeAddFailed:
                                if (NodeStopSendCounter < 2)
                                {
                                    NodeStopSendCounter++;
                                    NodeRemovedDelegate asyncDoneDelegate = new NodeRemovedDelegate(this.NodeRemovedFailed);
                                    IAsyncResult res = asyncDoneDelegate.BeginInvoke(null, true);
                                    asyncDoneDelegate.EndInvoke(res);
                                    SetSignalResponseReceived();
                                }
                                break;
                        }
                    }
                    break;

                //APPLICATION_CONTROLLER_UPDATE: results in events
                case APPLICATION_CONTROLLER_UPDATE:
                    {
                        // Update frames carry the status at Data[0] and the node id at Data[1];
                        // device classes sit at Data[3] to Data[5] and command classes start at
                        // Data[6].
                        byte nodeId = args.Data[1];
                        ApplicationControllerUpdateStatuses status = (ApplicationControllerUpdateStatuses)args.Data[0];
                        switch (status)
                        {
                            case ApplicationControllerUpdateStatuses.TransmitCompleted:
                            case ApplicationControllerUpdateStatuses.TransmitFailed:
                                break;
                            case ApplicationControllerUpdateStatuses.NodeInfoReceived:
                                {
                                    IDeviceInfo nodeInfo = new DeviceInfo();
                                    nodeInfo.Id = nodeId;
                                    if (args.Data.Length >= 3)
                                    {
                                        nodeInfo.Capability = 0;
                                        nodeInfo.Security = 0;
                                        nodeInfo.Reserved = 0;
                                        nodeInfo.Basic = args.Data[3];
                                        nodeInfo.Generic = args.Data[4];
                                        nodeInfo.Specific = args.Data[5];
                                        // Bytes past the first six are command classes; a 9-byte
                                        // frame yields three, Data[6] to Data[8].
                                        if ((args.Data.Length - 6) > 0)
                                        {
                                            nodeInfo.SupportedCommandClasses = new byte[(args.Data.Length - 6)];
                                            for (int i = 0; i < nodeInfo.SupportedCommandClasses.Length; i++)
                                            {
                                                nodeInfo.SupportedCommandClasses[i] = args.Data[i + 6];
                                            }
                                        }
                                    }
                                    if (ControllerUpdatedFunc != null)
                                    {
                                        ControllerUpdatedFunc(new ControllerUpdatedEventArgs(nodeInfo, ApplicationControllerUpdateStatuses.NodeInfoReceived));
                                    }
                                }
                                break;
                            case ApplicationControllerUpdateStatuses.NodeDeleted:
                                {
                                    // Deleted and added notifications carry only the node id in
                                    // the DeviceInfo passed to subscribers.
                                    IDeviceInfo nodeInfo = new DeviceInfo();
                                    nodeInfo.Id = nodeId;
                                    if (ControllerUpdatedFunc != null)
                                    {
                                        ControllerUpdatedFunc(new ControllerUpdatedEventArgs(nodeInfo, ApplicationControllerUpdateStatuses.NodeDeleted));
                                    }
                                }
                                break;
                            case ApplicationControllerUpdateStatuses.NodeAdded:
                                {
                                    SucNodeId = args.Data[1];

                                    IDeviceInfo nodeInfo = new DeviceInfo();
                                    nodeInfo.Id = nodeId;
                                    if (ControllerUpdatedFunc != null)
                                    {
                                        ControllerUpdatedFunc(new ControllerUpdatedEventArgs(nodeInfo, ApplicationControllerUpdateStatuses.NodeAdded));
                                    }
                                }
                                break;
                            case ApplicationControllerUpdateStatuses.RequestedNodeInfoReceived:
                                {
                                    // The node information requested by RequestNodeInfo has been received.
                                    requestedNode = new DeviceInfo();
                                    // requestedNode is rebuilt for every such frame, even when no
                                    // request is pending; with fewer than four bytes it stays an
                                    // empty DeviceInfo without an id.
                                    if (args.Data.Length >= 4)
                                    {
                                        requestedNode.Id = nodeId;
                                        requestedNode.Basic = args.Data[3];
                                        requestedNode.Generic = args.Data[4];
                                        requestedNode.Specific = args.Data[5];
                                        requestedNode.SupportedCommandClasses = new byte[0];
                                        if (args.Data.Length - 6 > 0)
                                        {
                                            requestedNode.SupportedCommandClasses = new byte[(args.Data.Length - 6)];
                                            for (int i = 0; i < args.Data.Length - 6; i++)
                                            {
                                                requestedNode.SupportedCommandClasses[i] = args.Data[i + 6];
                                            }
                                        }
                                    }

                                    // Only a pending RequestNodeInfo call is released; the flag is
                                    // cleared first so a later unsolicited frame does not set the
                                    // signal again.
                                    if (isNodeInfoRequested)
                                    {
                                        isNodeInfoRequested = false;
                                        SetSignalResponseReceived();
                                    }

                                    break;
                                }
                            case ApplicationControllerUpdateStatuses.ActionDone:
                                // ActionDone sets the signal without checking which operation is
                                // waiting.
                                SetSignalResponseReceived();
                                break;
                            case ApplicationControllerUpdateStatuses.ActionAborted:
                                // An abort releases only a pending RequestNodeInfo call and makes
                                // it return null.
                                if (isNodeInfoRequested)
                                {
                                    isNodeInfoRequested = false;
                                    requestedNode = null;
                                    SetSignalResponseReceived();
                                }
                                break;
                        }
                    }
                    break;
                case REQUEST_NEIGHBOR_UPDATE:
                    {
                        // A two-byte frame carries the update status at Data[1]; only Done and
                        // Failed store a result and release the caller, so any other status in a
                        // two-byte frame keeps it waiting, while a frame of any other length
                        // releases it without storing a result.
                        if (args.Data.Length == 2)
                        {
                            if (args.Data[1] == (byte)RequestNeighborUpdateStatuses.Done)
                            {
                                mRequestNodeNeighborUpdateResult = RequestNeighborUpdateStatuses.Done;
                                SetSignalResponseReceived();
                            }

                            if (args.Data[1] == (byte)RequestNeighborUpdateStatuses.Failed)
                            {
                                mRequestNodeNeighborUpdateResult = RequestNeighborUpdateStatuses.Failed;
                                SetSignalResponseReceived();
                            }
                        }
                        else
                        {
                            SetSignalResponseReceived();
                        }
                    }
                    break;
                //SET_LEARN_MODE Result
                case SET_LEARN_MODE:
                    {
                        // Learn mode frames carry the status at Data[1] and the node id at
                        // Data[2]; only Done and Failed release SetLearnMode, other statuses just
                        // raise the event.
                        if (args.Data.Length > 2)
                        {
                            byte nodeId = args.Data[2];
                            learnModeResult = (LearnMode)args.Data[1];
                            if (LearnModeStatusChangedFunc != null)
                            {
                                LearnModeStatusChangedFunc(new LearnModeStatusChangedEventArgs(args.Data, nodeId, (CommandTypes)args.CommandType, (LearnMode)learnModeResult));
                            }
                            switch (learnModeResult)
                            {
                                case LearnMode.Done:
                                case LearnMode.Failed:
                                    SetSignalResponseReceived();
                                    break;
                            }
                        }
                    }
                    break;

                //Slave learn mode Result
                case SET_SLAVE_LEARN_MODE:
                    {
                        // Only a frame of exactly four bytes is stored and releases the waiter;
                        // its bytes are copied so the field does not share the event's array.
                        if (args.Data.Length == 4)
                        {
                            slaveLearnModeResult = new byte[4];
                            Array.Copy(args.Data, slaveLearnModeResult, 4);
                            SetSignalResponseReceived();
                        }
                    }
                    break;
               
                // REPLACE_FAILED_NODE result
                case REPLACE_FAILED_NODE:
                    {
                        // Frames longer than one byte take the status from Data[1]; a single-byte
                        // frame takes it from Data[0] and is flagged with true in the event args.
                        FailedNodeStatus status;
                        if (args.Data.Length > 1)
                        {
                            status = (FailedNodeStatus)(args.Data[1]);
                            if (FailedNodeStatusChangedFunc != null)
                            {
                                FailedNodeStatusChangedFunc(new FailedNodeStatusChangedEventArgs(args.Data, 0, (CommandTypes)args.CommandType, status, false));
                            }
                        }
                        else
                        {
                            status = (FailedNodeStatus)(args.Data[0]);
                            if (FailedNodeStatusChangedFunc != null)
                            {
                                FailedNodeStatusChangedFunc(new FailedNodeStatusChangedEventArgs(args.Data, 0, (CommandTypes)args.CommandType, status, true));
                            }
                        }
                        // Only the final replace statuses release ReplaceFailedNode; intermediate
                        // statuses are reported through the event alone.
                        switch (status)
                        {
                            case FailedNodeStatus.FailReplaceDone:
                            case FailedNodeStatus.FailReplaceFailed:
                                SetSignalResponseReceived();
                                break;
                        }
                    }
                    break;
                // Responses that are handled by the requesting methods
                case REPLICATION_SEND_DATA:
                case REQUEST_NODE_INFO:
                case 0x95:
                    break;
                // Command types not matched above are treated as unsolicited and passed on with
                // the raw frame buffer.
                default:
                    if (UnsolititedFrameReceivedFunc != null)
                    {
                        UnsolititedFrameReceivedFunc(new UnsolititedFrameReceivedArgs(args.FrameBuffer));
                    }
                    break;
            }
        }

        /// <summary>Called by OnSessionLayerResponseReceivedCustomActions after a NodeAdd operation. Returns control, so that the GUI is not locked </summary>
        private delegate void NodeAddedDelegate();

        /// <summary>Called by OnSessionLayerResponseReceivedCustomActions after a NodeRemove operation. Returns control, so that the GUI is not locked </summary>
        private delegate void NodeRemovedDelegate();

        /// <summary>
        /// The node has been removed from the Z-Wave network
        /// </summary>
        private void NodeRemovedDone()
        {
            // Leaves remove mode without reading a response; it runs on a thread-pool thread but
            // the callback waits for it through EndInvoke.
            SessionLayer.ExecuteNonRequest(REMOVE_NODE_FROM_NETWORK, new byte[] { Convert.ToByte(Mode.StopRemoveNode) });
        }

        /// <summary>
        /// A failure occurs at the removable node stage, exit the remove node mode
        /// </summary>
        private void NodeRemovedFailed()
        {
            // Sends the same stop as NodeRemovedDone; the callback sets the signal after it
            // completes.
            SessionLayer.ExecuteNonRequest(REMOVE_NODE_FROM_NETWORK, new byte[] { Convert.ToByte(Mode.StopRemoveNode) });
        }

       
        /// <summary>
        /// Stops the inclusion mode
        /// </summary>
        private void NodeAddedDone()
        {
            // Unlike the other stop helpers this one uses ExecuteRequest, so it waits for the
            // controller's response before NodeAddedDoneCallback runs.
            SessionLayer.ExecuteRequest(ADD_NODE_TO_NETWORK, new byte[] { Convert.ToByte(Mode.StopAddNode) });
        }

        /// <summary>
        /// Reset application signal
        /// </summary>
        private void NodeAddedDoneCallback(IAsyncResult asyncResult)
        {
            // Runs after NodeAddedDone finishes; AsyncState is the true passed to BeginInvoke, and
            // setting the signal releases the blocked add, controller change or create-primary
            // call.
            if(asyncResult.IsCompleted && (bool)asyncResult.AsyncState)
            {
                SetSignalResponseReceived();
            }
        }

        /// <summary>
        /// Stops the inclusion mode after the protocol part is done
        /// </summary>
        private void NodeAddedProtocolDone()
        {
            if (addedNode.IsSlaveApi)
            {
                SessionLayer.ExecuteNonRequest(ADD_NODE_TO_NETWORK, new byte[] { Convert.ToByte(Mode.StopAddNode), SessionLayer.SequenceNumber });
            }
            else
            {
                SessionLayer.ExecuteNonRequest(ADD_NODE_TO_NETWORK, new byte[] { Convert.ToByte(Mode.StopAddNode), SessionLayer.SequenceNumber });
            }
        }

        /// <summary>
        /// Reset application signal
        /// </summary>
        private void NodeAddedProtocolDoneCallback(IAsyncResult asyncResult)
        {
            if (asyncResult.IsCompleted)
            {
                bool completed = (bool)asyncResult.AsyncState;
            }
        }

        /// <summary>
        /// Stops the inclusion mode after a failure
        /// </summary>
        private void NodeAddedFailed()
        {
            // Sends StopAddFailed without reading a response; the callback below then releases the
            // waiting caller.
            SessionLayer.ExecuteNonRequest(ADD_NODE_TO_NETWORK, new byte[] { Convert.ToByte(Mode.StopAddFailed) });
        }

        /// <summary>
        /// Reset application signal
        /// </summary>
        private void NodeAddedFailedCallback(IAsyncResult asyncResult)
        {
            // Runs after NodeAddedFailed completes and sets the signal when the state passed to
            // BeginInvoke is true.
            if (asyncResult.IsCompleted && (bool)asyncResult.AsyncState)
            {
                SetSignalResponseReceived();
            }
        }
        #endregion

        #region Protected variables
        /// <summary>
        /// Used during Node Removed operations. The done and failed statuses may be reported more than once
        /// The below counter is used to limit how often the stop request is sent
        /// </summary>
        protected long NodeStopSendCounter = 0;
        /// <summary>
        /// The learn mode result will be saved in this member variable.
        /// This variable is valid when waitForEvent member variable is true, and when the signal is set
        /// </summary>
        protected LearnMode learnModeResult;
        /// <summary>
        /// Wait for an event to finish. True when event is not finished
        /// </summary>
        protected bool waitForEvent = false;
        /// <summary>
        /// True while a node information request is pending
        /// </summary>
        private bool isNodeInfoRequested;
        /// <summary>
        /// Result of the last neighbor update request
        /// </summary>
        private RequestNeighborUpdateStatuses mRequestNodeNeighborUpdateResult;
        /// <summary>
        /// Cleared or pre-created by the add and replace methods, filled by the callback on
        /// NodeSlaveDone or NodeControllerDone, and returned after the wait; it is read and written
        /// from different threads without a lock.
        /// </summary>
        IDeviceInfo addedNode;
        /// <summary>
        /// Written by the RequestedNodeInfoReceived and ActionAborted callbacks and returned by
        /// RequestNodeInfo after its wait.
        /// </summary>
        IDeviceInfo requestedNode;
        /// <summary>
        /// Cleared by RemoveNodeFromNetwork and set by the callback to a DeviceInfo that carries
        /// only the node id.
        /// </summary>
        IDeviceInfo removedNode;
        /// <summary>
        /// Holds a copy of the last four-byte SET_SLAVE_LEARN_MODE callback frame.
        /// </summary>
        protected byte[] slaveLearnModeResult;
        protected SlaveLearnMode learnModeSlaveResult = 0;

        #endregion

        #region Controller Capability MACROS
        /// <summary>
        /// Single-bit masks for the Capability byte, so NetworkRole can test each bit
        /// independently.
        /// </summary>
        const byte CONTROLLER_IS_SECONDARY = 0x01;
        const byte ON_OTHER_NETWORK = 0x02;
        const byte CONTROLLER_IS_SIS = 0x04;
        const byte CONTROLLER_IS_REAL_PRIMARY = 0x08;
        const byte SUC_ENABLED = 0x10;
        #endregion

        #region Serial API functions
        /// <summary>
        /// Serial API function codes sent as the request type and matched against args.CommandType
        /// in the callback switch.
        /// </summary>
        const byte GET_CONTROLLER_CAPABILITIES = 0x05;
        const byte SET_ROUTING_INFO = 0x1B;
        const byte GET_NODE_PROTOCOL_INFO = 0x41;
        const byte SET_SERIAL_API_TO_DEFAULT = 0x42;
        const byte REPLICATION_RECEIVE_COMPLETE = 0x44;
        const byte REPLICATION_SEND_DATA = 0x45;
        const byte ASSIGN_RETURN_ROUTE = 0x46;
        const byte DELETE_RETURN_ROUTE = 0x47;
        const byte REQUEST_NEIGHBOR_UPDATE = 0x48;
        const byte APPLICATION_CONTROLLER_UPDATE = 0x49;
        const byte ADD_NODE_TO_NETWORK = 0x4A;
        const byte REMOVE_NODE_FROM_NETWORK = 0x4B;
        const byte CREATE_NEW_PRIMARY_CONTROLLER = 0x4C;
        const byte CONTROLLER_CHANGE = 0x4D;
        const byte REQUEST_NEIGHBOR_UPDATE_MR = 0x4E;
        const byte SET_LEARN_MODE = 0x50;
        const byte SET_SUC_RETURN_ROUTE = 0x51;
        const byte ENABLE_SUC = 0x52;
        const byte SET_SUC_NODE_ID = 0x54;
        const byte DELETE_SUC_RETURN_ROUTE = 0x55;
        const byte GET_SUC_NODE_ID = 0x56;
        const byte SEND_SUC_ID = 0x57;
        const byte REQUEST_NODE_INFO = 0x60;
        const byte REMOVE_FAILED_NODE_ID = 0x61;
        const byte IS_FAILED_NODE_ID = 0x62;
        const byte REPLACE_FAILED_NODE = 0x63;
        const byte GET_ROUTING_TABLE_LINE = 0x80;
        const byte SET_SLAVE_LEARN_MODE = 0xA4;
        const byte GET_VIRTUAL_NODES = 0xA5;
        const byte IS_VIRTUAL_NODE = 0xA6;
        #endregion
    }
}
