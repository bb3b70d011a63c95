#region Using

using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using Pridevex.Framework;
using Pridevex.ZWave;
using Pridevex.ZWave.Devices;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Events;
using Pridevex.ZWave.Exceptions;

#endregion

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
	/// <summary>
	/// This class handles a Z-Wave Device
	/// </summary>
	public class Device : 
		IDevice
	{
		#region Events
	
		event StatusChangedEventHandler mConnectionStatusChanged;
		/// <summary>
		/// Raised when the Device ConnectionStatus changes
		/// </summary>
		public event StatusChangedEventHandler ConnectionStatusChanged
		{
			add
			{
				lock(this)
				{
					mConnectionStatusChanged += value;
				}
			}
			remove
			{
				lock(this)
				{
					mConnectionStatusChanged -= value;
				}
			}
		}

		event DeviceAppCommandHandlerEventHandler mApplicationCommandHandlerEvent;
		/// <summary>
		/// Raised on a application command handler event
		/// </summary>
		public event DeviceAppCommandHandlerEventHandler ApplicationCommandHandlerEvent
		{
			add
			{
				lock(this)
				{
					mApplicationCommandHandlerEvent += value;
				}
			}
			remove
			{
				lock(this)
				{
					mApplicationCommandHandlerEvent -= value;
				}
			}
		}

		event DeviceAppSlaveCommandHandlerEventHandler mApplicationSlaveCommandHandlerEvent;
		/// <summary>
		/// Raised on a application slave command handler event
		/// </summary>
		public event DeviceAppSlaveCommandHandlerEventHandler ApplicationSlaveCommandHandlerEvent
		{
			add
			{
				lock(this)
				{
					mApplicationSlaveCommandHandlerEvent += value;
				}
			}
			remove
			{
				lock(this)
				{
					mApplicationSlaveCommandHandlerEvent -= value;
				}
			}
		}

		event DeviceAppCommandHandler_BridgeEventHandler mApplicationCommandHandlerBridgeEvent;
		/// <summary>
		/// Raised on a application command handler event
		/// </summary>
		public event DeviceAppCommandHandler_BridgeEventHandler ApplicationCommandHandler_BridgeEvent
		{
			add
			{
				lock(this)
				{
					mApplicationCommandHandlerBridgeEvent += value;
				}
			}
			remove
			{
				lock(this)
				{
					mApplicationCommandHandlerBridgeEvent -= value;
				}
			}
		}

		#endregion

		#region Data members

		/// <summary>Session Layer</summary>
		private ISessionLayer mSessionLayer;
		/// <summary>Gets the SessionLayer</summary>
		public ISessionLayer SessionLayer
		{
			get
			{
				return mSessionLayer;
			}
		}

		/// <summary>Device Id</summary>
		private byte mId;
		/// <summary>Home Id</summary>
		private byte[] mHomeId;
		/// <summary>Device Type</summary>
		private string mType;
		/// <summary>Device Chip Type</summary>
		private byte mChipType;
		/// <summary>Device Chip Revision</summary>
		private byte mChipRevision;
		/// <summary>Serial API Version</summary>
		private byte mSerialApiVersion;

		/// <summary>Serial Port</summary>
		private string mSerialPort;
		/// <summary>Device Flash</summary>
		private IDeviceFlash mFlash;
		/// <summary>Device Timer</summary>
		private IDeviceTimer mTimer;
		/// <summary>Device Memory</summary>
		private IDeviceMemory mMemory;
		/// <summary>Device Leds</summary>
		private DeviceLedCollection mLeds;
		/// <summary>Device ConnectionStatus</summary>
		private ConnectionStatuses mConnectionStatus;
		/// <summary>Device Version information</summary>
		private VersionInfo mVersion = new VersionInfo();
		/// <summary>Device CapabilityBitmask</summary>
		private NodeBitmask mNodeBitmask= new NodeBitmask();
		/// <summary>Signals a received response</summary>
		private AutoResetEvent asyncResponseReceived = new AutoResetEvent(false);
		/// <summary>Is device a slave api</summary>
		private bool mIsSlaveApi;
		/// <summary>Is device a Virtual</summary>
		private bool mIsVirtual;
		/// <summary>Is device failed</summary>
		private bool mIsFailed;

		/// <summary>Device Capability</summary>
		private byte mCapability;
		/// <summary>Device Security</summary>
		private byte mSecurity;
		/// <summary>Device Reserved</summary>
		private byte mReserved;
		/// <summary>Device basic device class it belongs to</summary>
		private byte mBasic; //Basic Device Class. Ex: BASIC_TYPE_CONTROLLER, BASIC_TYPE_ROUTING_SLAVE etc
		/// <summary>Device generic device class it belongs to</summary>
		private byte mGeneric; //Generic Device Class. Ex: GENERIC_TYPE_THERMOSTAT etc
		/// <summary>Device specific device class it belongs to</summary>
		private byte mSpecific; //Specific Device Class. Ex: SPECIFIC_TYPE_THERMOSTAT_HEATING etc

		/// <summary>Contains the command classes supported</summary>
		private byte[] mSupportedCommandClasses;
		/// <summary>Device SyncCount</summary>
		private byte mSyncCount;

		#endregion

		#region Constructors Destructor

		protected Device()
		{

		}

		/// <summary>
		/// Constructs a Device object given a Session Layer
		/// </summary>
		/// <param name="sessionLayer">A Session Layer instance</param>
		public Device(
			ISessionLayer sessionLayer)
		{
			mSessionLayer = sessionLayer;

			if (mSessionLayer != null)
			{
				mSessionLayer.ResponseReceived += 
					new ResponseReceivedEventHandler(this.OnSessionLayerResponseReceived);
			}

			mFlash = new DeviceFlash(sessionLayer);
			mFlash.Device = this;
			
			mLeds = new DeviceLedCollection();
			
			mMemory = new DeviceMemory(sessionLayer);
			mMemory.Device = this;

			mTimer = new DeviceTimer();
		}
		#endregion

		#region Session Layer

		/// <summary>
		/// Log the top of the session layer thread
		/// </summary>
		protected void LogTopSession()
		{
		}

		/// <summary>
		/// Handle a session layer response received event.
		/// </summary>
		/// <param name="args">Event args.</param>
		private void OnSessionLayerResponseReceived(ResponseReceivedEventArgs args)
		{
			switch (args.CommandType)
			{
				case (byte)Pridevex.ZWave.Enums.CommandTypes.ApplicationCommand:
				{
					if (mApplicationCommandHandlerEvent != null)
					{
						// Process the app command to create parse values
						byte sourceNodeId = 0;
						byte commandClass = 0;
						byte commandKey = 0;
						List<ParameterValue> parms = ProcessResponse(args.FrameBuffer, (Pridevex.ZWave.Enums.CommandTypes)args.CommandType, out sourceNodeId, out commandClass, out commandKey);

						mApplicationCommandHandlerEvent(new DeviceAppCommandHandlerEventArgs(args.FrameBuffer, sourceNodeId, commandClass, commandKey, parms));
					}
					if (mApplicationSlaveCommandHandlerEvent != null && IsSlaveApi)
					{
						// Process the app command to create parse values
						byte sourceNodeId = 0;
						byte commandClass = 0;
						byte commandKey = 0;
						List<ParameterValue> parms = ProcessResponse(args.FrameBuffer, (Pridevex.ZWave.Enums.CommandTypes)args.CommandType, out sourceNodeId, out commandClass, out commandKey);

						mApplicationSlaveCommandHandlerEvent(new DeviceAppSlaveCommandHandlerEventArgs(args.FrameBuffer, sourceNodeId, commandClass, commandKey, parms));
					}
					break;
				}
				
				case (byte)Pridevex.ZWave.Enums.CommandTypes.ApplicationSlaveCommand:
				{
					if (mApplicationSlaveCommandHandlerEvent != null)
					{
						// Process the app command to create parse values
						byte sourceNodeId = 0;
						byte destinationNodeId = 0;
						byte commandClass = 0;
						byte commandKey = 0;
						List<ParameterValue> parms = ProcessSlaveResponse(args.FrameBuffer, (Pridevex.ZWave.Enums.CommandTypes)args.CommandType, out sourceNodeId, out destinationNodeId, out commandClass, out commandKey);

						mApplicationSlaveCommandHandlerEvent(new DeviceAppSlaveCommandHandlerEventArgs(args.FrameBuffer, sourceNodeId, commandClass, commandKey, parms));
					}
					break;
				}

				case (byte)CommandTypes.ApplicationCommandHandler_BridgeEvent:
				{
					if (mApplicationCommandHandlerBridgeEvent != null)
					{
						// Process the app command to create parse values
						byte sourceNodeId = 0;
						byte commandClass = 0;
						byte commandKey = 0;
						byte[] destinationNodeIds = null;
						List<ParameterValue> parms = ProcessResponse_Bridge(args.FrameBuffer, (Pridevex.ZWave.Enums.CommandTypes)args.CommandType, out sourceNodeId, out destinationNodeIds, out commandClass, out commandKey);

						mApplicationCommandHandlerBridgeEvent(new DeviceAppCommandHandler_BridgeEventArgs(args.FrameBuffer, sourceNodeId, destinationNodeIds, commandClass, commandKey, parms));
					}
					break;
				}
			}

			OnSessionLayerResponseReceivedCustomActions(args);
		}

		/// <summary>Process the received response</summary>
		/// <param name="args">Response event args</param>
		protected virtual void OnSessionLayerResponseReceivedCustomActions(ResponseReceivedEventArgs args)
		{
			if (args.CommandType == (byte)CommandTypes.ApplicationUpdateRequest && mApplicationCommandHandlerEvent != null)
			{
				mApplicationCommandHandlerEvent(new DeviceAppCommandHandlerEventArgs(args.FrameBuffer, 0, 0, args.CommandType, null));
			}
		}

		/// <summary>Process the requested response</summary>
		/// <param name="response">the response to process</param>
		/// <param name="requestCommand">Command requested</param>
		/// <param name="sourceNodeId">Source node id to parse</param>
		/// <param name="commandClass">Command class to parse</param>
		/// <param name="commandKey">Command key to parse</param>
		private List<ParameterValue> ProcessResponse(byte[] response, Pridevex.ZWave.Enums.CommandTypes requestCommand, out byte sourceNodeId, out byte commandClass, out byte commandKey)
		{
			List<ParameterValue> pv = null;

			sourceNodeId = 0;
			commandClass = 0;
			commandKey = 0;

			if (response != null && response.Length > 7)
			{
				if (response[3] == (byte)requestCommand)
				{
					sourceNodeId = response[5];
					
					//Lets get the payload.
					byte len = response[6];
					if (len >= 2 && response.Length > len + 7)
					{
						//Payload is commandClass(1) + key(1) + PayloadValues(n).
						byte[] payload = new byte[len - 2];
						for (int i = 0; i < len - 2; ++i)
						{
							payload[i] = response[i+7+2];
						}

						commandClass = response[7];
						commandKey = response[8];
						pv = ProcessInternal(commandClass, commandKey, payload);
					}
				}
			}

			return pv;
		}

		/// <summary>Process the requested response for ApplicationSlaveCommand</summary>
		/// <param name="response">the response to process</param>
		/// <param name="requestCommand">Command requested</param>
		/// <param name="sourceNodeId">Source node id to parse</param>
		/// <param name="destinationNodeId">Destination node id to parse</param>
		/// <param name="commandClass">Command class to parse</param>
		/// <param name="commandKey">Command key to parse</param>
		private List<ParameterValue> ProcessSlaveResponse(byte[] response, Pridevex.ZWave.Enums.CommandTypes requestCommand, out byte sourceNodeId, out byte destinationNodeId, out byte commandClass, out byte commandKey)
		{
			List<ParameterValue> pv = null;

			sourceNodeId = 0;
			destinationNodeId = 0;
			commandClass = 0;
			commandKey = 0;

			if (response != null && response.Length > 8)
			{
				if (response[3] == (byte)requestCommand)
				{
					sourceNodeId = response[5];
					destinationNodeId = response[6];
					
					//Lets get the payload.
					byte len = response[7];
					if (len >= 2 && response.Length > len + 8)
					{
						//Payload is commandClass(1) + key(1) + PayloadValues(n).
						byte[] payload = new byte[len - 2];
						for (int i = 0; i < len - 2; ++i)
						{
							payload[i] = response[i+8+2];
						}

						commandClass = response[8];
						commandKey = response[9];
						pv = ProcessInternal(commandClass, commandKey, payload);
					}
				}
			}

			return pv;
		}

		/// <summary>Process the requested response for ApplicationCommandHandlerBridge</summary>
		/// <param name="response">the response to process</param>
		/// <param name="requestCommand">Command requested</param>
		/// <param name="sourceNodeId">Source node id to parse</param>
		/// <param name="destinationNodeIds">Destination node ids to parse</param>
		/// <param name="commandClass">Command class to parse</param>
		/// <param name="commandKey">Command key to parse</param>
		private List<ParameterValue> ProcessResponse_Bridge(byte[] response, Pridevex.ZWave.Enums.CommandTypes requestCommand, out byte sourceNodeId, out byte[] destinationNodeIds, out byte commandClass, out byte commandKey)
		{
			List<ParameterValue> pv = null;

			sourceNodeId = 0;
			destinationNodeIds = null;
			commandClass = 0;
			commandKey = 0;

			if (response != null && response.Length > 8)
			{
				if (response[3] == (byte)requestCommand)
				{
					//Lets get the Destination Modes.
					byte destinationModeIds = response[4];
					destinationModeIds = (byte)((destinationModeIds & 0x0c) >> 2);

					if (destinationModeIds == 0) //None Device 
					{
						destinationNodeIds = new byte[1];
						destinationNodeIds[0] = response[5];
					}
					else if (destinationModeIds == 2) //Multicast
					{
						destinationNodeIds = new byte[1];
					}
					else
					{
						destinationNodeIds = new byte[1];
						destinationNodeIds[0] = 0xFF; //broadcast
					}

					sourceNodeId = response[6];
					
					//Lets get the payload.
					byte len = response[7];
					if (len >= 2 && response.Length > len + 8)
					{
						//Payload is commandClass(1) + key(1) + PayloadValues(n).
						byte[] payload = new byte[len - 2];
						for (int i = 0; i < len - 2; ++i)
						{
							payload[i] = response[i+8+2];
						}

						commandClass = response[8];
						commandKey = response[9];
						pv = ProcessInternal(commandClass, commandKey, payload);
					}
				}
			}

			return pv;
		}

		/// <summary>Process the internal buffer and send back the desired information.</summary>
		/// <param name="commandClass">The command class to process.</param>
		/// <param name="commandKey">The command to process.</param>
		/// <param name="cmdBuff">The command buffer.</param>
		private static List<ParameterValue> ProcessInternal(byte commandClass, byte commandKey, byte[] cmdBuff)
		{
			List<ParameterValue> pv = null;

			CommandClasses.CommandClass cc = CommandClasses.FindByName((CommandClasses.Types)commandClass);
			CommandClasses.Command cmd = cc?.FindCommandByKey(commandKey);
			if (cc != null && cmd != null)
			{
				PayloadValues pv1 = new PayloadValues(cc, cmd, cmdBuff);
				if (pv1 != null && pv1.ParametersValues != null && pv1.ParametersValues.Count > 0)
				{
					pv = pv1.ParametersValues;
				}
			}

			return pv;
		}

		/// <summary>Process the requested response</summary>
		/// <param name="response">the response to process</param>
		/// <param name="requestCommand">Command requested</param>
		/// <param name="commandClass">Command class to parse</param>
		/// <param name="commandKey">Command key to parse</param>
		private List<ParameterValue> ProcessResponse(byte[] response, Pridevex.ZWave.Enums.CommandTypes requestCommand, CommandClasses.Types commandClass, CommandClasses.CommandTypes commandKey)
		{
			List<ParameterValue> pv = null;

			if (response != null && response.Length > 7)
			{
				if (response[3] == (byte)requestCommand)
				{
					//Lets get the payload.
					byte len = response[6];
					if (len >= 2 && response.Length > len + 7)
					{
						//Payload is commandClass(1) + key(1) + PayloadValues(n).
						byte[] payload = new byte[len - 2];
						for (int i = 0; i < len - 2; ++i)
						{
							payload[i] = response[i+7+2];
						}

						if (response[7] == (byte)commandClass)
						{
							CommandClasses.CommandClass cc = CommandClasses.FindByName((CommandClasses.Types)commandClass);
							CommandClasses.Command cmd = cc.FindCommandByName(commandKey);
							PayloadValues pv1 = new PayloadValues(cc, cmd, payload);
							if (pv1 != null && pv1.ParametersValues != null && pv1.ParametersValues.Count > 0)
							{
								pv = pv1.ParametersValues;
							}
						}
					}
				}
			}

			return pv;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets/Sets the Id
		/// </summary>
		public byte Id
		{
			get
			{
				return mId;
			}
			set
			{
				mId = value;
			}
		}

		/// <summary>Gets/Sets the HomeId</summary>
		/// <remarks>HomeId is 4 bytes</remarks>
		public byte[] HomeId
		{
			get
			{
				return mHomeId;
			}
			set
			{
				mHomeId = value;
			}
		}

		/// <summary>
		/// Gets/Sets the Type
		/// </summary>
		public string Type
		{
			get
			{
				if (string.IsNullOrEmpty(mType))
				{
					GenericDevices.GenericDevice genDevice = GenericDevices.FindByKey(Generic);
					if (genDevice != null)
					{
						mType = string.IsNullOrEmpty(genDevice.Help) ? genDevice.Name : genDevice.Help;
					}
					else
					{
						mType = "Generic Device:" + Tools.ToHexString(Generic);
					}
				}
				return mType;
			}
			set
			{
				mType = value;
			}
		}

		/// <summary>
		/// Gets/Sets the Chip Type
		/// </summary>
		public byte ChipType
		{
			get
			{
				return mChipType;
			}
			set
			{
				mChipType = value;
			}
		}

		/// <summary>
		/// Gets/Sets the Chip Revision
		/// </summary>
		public byte ChipRevision
		{
			get
			{
				return mChipRevision;
			}
			set
			{
				mChipRevision = value;
			}
		}

		/// <summary>
		/// Gets/Sets the Serial API Version
		/// </summary>
		public byte SerialApiVersion
		{
			get
			{
				return mSerialApiVersion;
			}
			set
			{
				mSerialApiVersion = value;
			}
		}

		/// <summary>
		/// Gets/Sets the Serial Port
		/// </summary>
		public string SerialPort
		{
			get
			{
				return mSerialPort;
			}
			set
			{
				mSerialPort = value;
			}
		}
		/// <summary>
		/// Gets/Sets the Flash
		/// </summary>
		public IDeviceFlash Flash
		{
			get
			{
				return mFlash;
			}
			set
			{
				mFlash = value;
			}
		}

		/// <summary>
		/// Gets/Sets the Timer
		/// </summary>
		public IDeviceTimer Timer
		{
			get
			{
				return mTimer;
			}
			set
			{
				mTimer = value;
			}
		}
		
		/// <summary>
		/// Gets/Sets the Memory
		/// </summary>
		public IDeviceMemory Memory
		{
			get
			{
				return mMemory;
			}
			set
			{
				mMemory = value;
			}
		}

		/// <summary>
		/// Gets the Leds
		/// </summary>
		public DeviceLedCollection Leds
		{
			get
			{
				return mLeds;
			}
		}

		/// <summary>
		/// Gets/Sets the ConnectionStatus
		/// </summary>
		public ConnectionStatuses ConnectionStatus
		{
			get
			{
				return mConnectionStatus;
			}
			set
			{
				StatusChangedArgs args = new StatusChangedArgs((int)mConnectionStatus, (int)value);

				mConnectionStatus = value;

				if (mConnectionStatusChanged != null)
				{
					mConnectionStatusChanged(args);
				}
			}
		}

		/// <summary>
		/// Gets/Sets the VersionInfo
		/// </summary>
		public VersionInfo Version
		{
			get
			{
				return mVersion;
			}
			set
			{
				mVersion = value;
			}
		}
		/// <summary>
		/// Gets/Sets the NodeBitmask/
		/// </summary>
		public NodeBitmask CapabilityBitmask
		{
			get
			{
				return mNodeBitmask;
			}
			set
			{
				mNodeBitmask = value;
			}
		}

		/// <summary>
		/// Gets/Sets if the api is a slave api
		/// </summary>
		public bool IsSlaveApi
		{
			get
			{
				return mIsSlaveApi;
			}
			set
			{
				mIsSlaveApi = value;
			}
		}

		/// <summary>
		/// Gets/Sets if device is a virtual device
		/// </summary>
		public bool IsVirtual
		{
			get
			{
				return mIsVirtual;
			}
			set
			{
				mIsVirtual = value;
			}
		}

		/// <summary>
		/// Gets/Sets if device is faile
		/// </summary>
		public bool IsFailed
		{
			get
			{
				return mIsFailed;
			}
			set
			{
				mIsFailed = value;
			}
		}
		/// <summary>
		/// Gets/Sets Device Capability
		/// </summary>
		public byte Capability
		{
			get
			{
				return mCapability;
			}
			set
			{
				mCapability = value;
			}
		}

		/// <summary>
		/// Gets/Sets Device Security
		/// </summary>
		public byte Security
		{
			get
			{
				return mSecurity;
			}
			set
			{
				mSecurity = value;
			}
		}
		/// <summary>
		/// Gets/Sets Device Reserved
		/// </summary>
		public byte Reserved
		{
			get
			{
				return mReserved;
			}
			set
			{
				mReserved = value;
			}
		}

		/// <summary>
		/// Gets/Sets the basic device clas this device belongs to
		/// </summary>
		public byte Basic
		{
			get
			{
				return mBasic;
			}
			set
			{
				mBasic = value;
			}
		}

		/// <summary>
		/// Gets/Sets the generic device clas this device belongs to
		/// </summary>
		public byte Generic
		{
			get
			{
				return mGeneric;
			}
			set
			{
				mGeneric = value;
			}
		}

		/// <summary>
		/// Gets/Sets the specific device clas this device belongs to
		/// </summary>
		public byte Specific
		{
			get
			{
				return mSpecific;
			}
			set
			{
				mSpecific = value;
			}
		}

		/// <summary>
		/// Gets if device is listening
		/// </summary>
		public bool IsListening
		{
			get	
			{
				return (Capability & 0x80) != 0 ? true : false;
			}
		}
	
		/// <summary>
		/// Gets/Sets the Supported Command Classes
		/// </summary>
		public byte[] SupportedCommandClasses
		{
			get
			{
				return mSupportedCommandClasses;
			}
			set
			{
				mSupportedCommandClasses = value;
			}
		}

		/// <summary>
		/// Gets the SyncCount
		/// </summary>
		public byte SyncCount
		{
			get
			{
				return mSyncCount;
			}
		}
		#endregion

		#region Connection Methods

		/// <summary>
		/// Opens the connection with a device
		/// </summary>
		/// <param name="portName">Serial port</param>
		public void Open(string portName)
		{
			mSessionLayer.Open(portName);
			SerialPort = portName;
			ConnectionStatus = ConnectionStatuses.Opened;
		}

		/// <summary>
		/// Closes the connection with device.
		/// </summary>
		public void Close()
		{
			mSessionLayer.Close();
			ConnectionStatus = ConnectionStatuses.Closed;
		}

		/// <summary>
		/// Resets the Device
		/// </summary>
		/// <remarks>not implemented</remarks>
		public void Reset()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		/// <summary>
		/// Requests the node information
		/// </summary>
		/// <remarks>not implemented</remarks>
		public void RequestNodeInfo()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		#endregion

		#region IO Methods

		/// <summary>
		/// reset SignalResponseReceived
		/// </summary>
		protected void ResetSignalResponseReceived()
		{
			Tools._writeDebugDiagnosticMessage("ResetSignalResponseReceived", true, true, 2);
			asyncResponseReceived.Reset();
			SessionLayer.IsAutoIncrementSequenceNumber = false;
		}

		/// <summary>
		/// Set SignalResponseReceived
		/// </summary>
		protected virtual void SetSignalResponseReceived()
		{
			Tools._writeDebugDiagnosticMessage("SetSignalResponseReceived", true, true, 2);
			asyncResponseReceived.Set();
			SessionLayer.IsAutoIncrementSequenceNumber = true;
		}

		/// <summary>
		/// Wait for a SignalResponseReceived (Infinite time)
		/// </summary>
		protected void WaitOneSignalResponseReceived()
		{
			Tools._writeDebugDiagnosticMessage("WaitOneSignalResponseReceived", true, true, 2);
			asyncResponseReceived.WaitOne();
		}

		/// <summary>
		/// Wait for a SignalResponseReceived
		/// </summary>
		/// <param name="milisecondsTimeout">number of miiliseconds to wait</param>
		/// <param name="exitContext">leave the synchronized domain before the wait</param>
		protected void WaitOneSignalResponseReceived(int milisecondsTimeout, bool exitContext)
		{
			Tools._writeDebugDiagnosticMessage("WaitOneSignalResponseReceived", true, true, 2);
			asyncResponseReceived.WaitOne(milisecondsTimeout, exitContext);
		}
		#endregion

		#region Miscellaneous Methods

		/// <summary>Send Data</summary>
		/// <param name="nodeId">Destination Node Id</param>
		/// <param name="data">Data to send</param>
		/// <param name="txOptions">Transmit option</param>
		/// <param name="command">Send/SendMeta</param>
		/// <returns></returns>
		private TransmitStatuses SendDataInternal(byte nodeId, byte[] data, TransmitOptions txOptions, CommandTypes command)
		{
			if (data[0] != 0)
			{
				CommandClasses.CommandClass cc = CommandClasses.FindByName((CommandClasses.Types)data[0]);
				CommandClasses.Command cmd = cc?.FindCommandByKey(data[1]);
				if (cc != null && cmd != null)
				{
					LogTopSession();
				}
				else
				{
					LogTopSession();
				}
			}
			else
			{
				LogTopSession();
			}

			IsSupportedSerialApiCommand((byte)command, true);

			List<byte> cmdBuff = new List<byte>();
			cmdBuff.Add(nodeId);
			cmdBuff.Add((byte)data.Length);
			for (int i = 0; i < data.Length; ++i)
			{
				cmdBuff.Add(data[i]);
			}
			cmdBuff.Add((byte)txOptions);
			cmdBuff.Add(mSessionLayer.SequenceNumber);
			List<byte[]> response = SessionLayer.ExecuteRequest((byte)command, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, cmdBuff.ToArray());
			if (response.Count == 2 && response[1].Length > 1)
			{
				return (TransmitStatuses)response[1][1];
			}
			else
			{
				return TransmitStatuses.TransmitOptionNotAck;
			}
		}

		/// <summary>
		///  Sends a command frame to the specified Z-Wave node.
		/// </summary>
		/// <param name="nodeId">Destination Node Id</param>
		/// <param name="data">Data to send</param>
		/// <param name="txOptions">Transmit option</param>
		/// <returns>Transmit Status</returns>
		public TransmitStatuses SendData(byte nodeId, byte[] data, TransmitOptions txOptions)
		{
			return this.SendDataInternal(nodeId, data, txOptions, CommandTypes.SendData);	
		}

		/// <summary>Send a message for transmission</summary>
		/// <param name="nodeId">Destination Node Id</param>
		/// <param name="data">Data to Send</param>
		/// <param name="txOptions">Transmition Options</param>
		/// <returns>Transmit Status</returns>
		public TransmitStatuses SendDataMeta(byte nodeId, byte[] data, TransmitOptions txOptions)
		{
			return this.SendDataInternal(nodeId, data, txOptions, CommandTypes.SendDataMeta);
		}

		/// <summary>Sends a request to transmit data via SerialAPI_SEND_DATA_MULTI</summary>
		/// <param name="nodeIdList">List of node id which data is transmitted to.</param>
		/// <param name="data">Data to Send</param>
		/// <param name="txOptions">Transmition Options</param>
		public TransmitStatuses SendDataMulti(List<byte> nodeIdList, byte[] data, TransmitOptions txOptions)
		{
			LogTopSession();

			IsSupportedSerialApiCommand((byte)CommandTypes.SendDataMulti, true);

			byte[] buffer = null;
			byte nodeCount = 0;
			int position = 1;
			nodeCount = (byte)nodeIdList.Count;
			buffer = new byte[4 + nodeCount + data.Length];
			buffer[0] = nodeCount;

			// copy node id list to packet
			foreach (byte node in nodeIdList)
			{
				buffer[position] = node;
				++position;
			}

			buffer[position++] = (byte)data.Length;

			// copy data to packet
			for (int i = 0; i < data.Length; ++i)
			{
				buffer[position] = data[i];
				++position;
			}

			buffer[2 + nodeCount + data.Length] = (byte)txOptions;
			// Set callback (sequence number) 
			buffer[3 + nodeCount + data.Length] = SessionLayer.SequenceNumber;

			// send request to module
			List<byte[]> response = mSessionLayer.ExecuteRequest((byte)CommandTypes.SendDataMulti, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, buffer);
			if (response.Count == 2 && response[1].Length > 1)
			{
				return (TransmitStatuses)response[1][1];
			}
			else
			{
				return TransmitStatuses.TransmitOptionNotAck;
			}
		}
		/// <summary>
		///  Sends a command frame using repeater(s) to the specified Z-Wave node.
		/// </summary>
		/// <param name="nodeId">Destination Node Id</param>
		/// <param name="data">Data to send</param>
		/// <param name="txOptions">Transmit option</param>
		/// <remarks>only supported on certain z-wave hardware and software interfaces</remarks>
		public TransmitStatuses SendDataMR(byte nodeId, byte[] data, TransmitOptions txOptions, byte[] route, int timeout)
		{
			LogTopSession();

			if (IsSupportedSerialApiCommand((byte)CommandTypes.SendDataMR, true))
			{
				byte[] routeSequence = new byte[4];
				for (int i = 0; i < routeSequence.Length; ++i)
				{
					if (i < route.Length)
					{
						routeSequence[i] = route[i];
					}
					else
					{
						routeSequence[i] = 0x00;
					}
				}

				List<byte> cmdBuffer = new List<byte>();
				cmdBuffer.Add(nodeId);
				cmdBuffer.Add((byte)data.Length);
				cmdBuffer.AddRange(data);
				cmdBuffer.Add((byte)txOptions);
				cmdBuffer.AddRange(routeSequence);
				cmdBuffer.Add(SessionLayer.SequenceNumber);

				List<byte[]> response = SessionLayer.ExecuteRequest((byte)CommandTypes.SendDataMR, 2, timeout, cmdBuffer.ToArray());
				if (response.Count == 2 && response[1] != null && response[1].Length > 1)
				{
					return (TransmitStatuses)response[1][1];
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
		/// Enable/Disable the bootloader
		/// </summary>
		/// <param name="enable">enable or disable</param>
		/// <returns>true if it succeded</returns>
		public bool SetProgrammingMode(bool enable)
		{
			LogTopSession();

			bool result = false;
			if (enable)
			{
				byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.BeginProgramming, new byte[]{mSessionLayer.SequenceNumber});
				if (response != null && response.Length > 0)
				{
					mSyncCount = response[0];
					result = true;
				}
			}
			else
			{
				byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.EndProgramming, new byte[]{mSessionLayer.SequenceNumber});
				if (response != null && response.Length > 0)
				{
					mSyncCount = response[0];
					result = true;
				}
			}

			return result;
		}

		/// <summary>
		/// Erase's the chip connected to the device
		/// </summary>
		/// <param name="isAsic">Asic size</param>
		public void EraseChip(bool isAsic)
		{
			Flash.Erase(isAsic);
		}

		/// <summary>
		/// Inspect the connected chip
		/// </summary>
		public void ReadSignatureBits()
		{
			LogTopSession();

			byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.ChipInspection, new byte[]{0, mSessionLayer.SequenceNumber});
			
			/*
			Data is returned in the format:
			lockS1,lockS0,testS1,testS2,testS3,family,struct and real mask,ret value(S12)
			Structmask and easeflash count gives the device.
			for 128kB of flash is ds=0x00
			0x0C=92190  
			*/
			if (response.Length == 8)
			{	
				if (response[0] == 0x7F && response[1] == 0x7F && response[2] == 0x7F && response[3] == 0x7F && response[4] == 0x1F	//Flash
					&& (response[5] == 0x02 || response[5] == 0x03))	//Old Asic
				{
					Constants.BLANK_VALUE = 0x00;
					Constants.FLASH_SIZE = 0x10000;		//64k
					Constants.PAGES_IN_FLASH = 0x0100;	//256
					
					this.ChipType = 0x04;
					this.Flash.Pages = new List<IFlashPage>(new IFlashPage[Constants.PAGES_IN_FLASH]);
				}
				else if (response[3] == 0x7F && response[4] == 0x1F)
				{
					Constants.BLANK_VALUE = 0xFF;
					Constants.FLASH_SIZE = 0x8000;		//32k
					Constants.PAGES_IN_FLASH = 0x0080;	//128

					this.Flash.Pages = new List<IFlashPage>(new IFlashPage[Constants.PAGES_IN_FLASH]);

					if (response[6] >= 0x06)
					{
						ChipType = 3;
					}
					else
					{
						ChipType = 2;
					}
				}				
				else if (response[3] == 0x9E && response[4] == 0x95)
				{
					Constants.BLANK_VALUE = 0xFF;
					Constants.FLASH_SIZE = 0x8000;				//32k
					Constants.PAGES_IN_FLASH = 0x0100;			//256
					
					this.Flash.Pages = new List<IFlashPage>(new IFlashPage[Constants.PAGES_IN_FLASH]);

					ChipType = 1;
				}
				else
				{
					this.ChipType = 0x00;
				}
				Constants.BYTES_IN_PAGE = Constants.FLASH_SIZE / Constants.PAGES_IN_FLASH;
			}
		}

		/// <summary>
		/// Returns the Read Lock Bit information
		/// </summary>
		/// <returns>Lock bits</returns>
		public byte ReadLockBits()
		{
			LogTopSession();

			byte lockBits = 0xFF;

			byte sequence = mSessionLayer.SequenceNumber;
			byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.ReadLockBit, new byte[]{ChipType, sequence});
			if (response.Length == 2 && response[1] == sequence)
			{
				lockBits = response[0];
			}

			return lockBits;
		}

		/// <summary>
		/// Writes the write lock bit on the chip
		/// </summary>
		/// <param name="lockBits">Lock bits to write</param>
		/// <returns></returns>
		public bool WriteLockBits(byte lockBits)
		{
			LogTopSession();

			bool ret = false;

			byte sequence = mSessionLayer.SequenceNumber;
			byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.WriteLockBit, new byte[]{ChipType, lockBits, sequence});
			if (response.Length == 2)
			{
				ret = ((response[0] == (byte)SpiCommandRetrunValues.Ok || response[0] == (byte)SpiCommandRetrunValues.OkLockBitDetected) && response[1] == sequence);
			}

			return ret;
		}

		/// <summary>Calculates and sets the write cycle time (default 7.3 MHz)</summary>
		public bool SetWriteCycleTime()
		{
			return this.SetWriteCycleTime(-1f);
		}

		/// <summary>Calculates and sets the write cycle time for certain device</summary>
		/// <param name="xtalFrequencyMHz">The device clock rate in Mhz. Leave blank for default value depending on the type of the device (Written on Flashing Window in white box where it's says: AA 55 Ah 25Th 02h DevType MCUClk F_MISO or something like that)</param>
		/// 
		public bool SetWriteCycleTime(float xtalFrequencyMHz)
		{
			LogTopSession();

			bool ret = false;

			byte sequence = mSessionLayer.SequenceNumber;
			byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.SetWriteTime, new byte[]{CalculateWriteCycle(xtalFrequencyMHz), sequence});
			if (response.Length == 2)
			{
				ret = ((response[0] == (byte)SpiCommandRetrunValues.Ok || response[0] == (byte)SpiCommandRetrunValues.OkLockBitDetected) && response[1] == sequence);
			}

			return ret;
		}

		/// <summary>
		/// Sets the work mode for Protocol or Libray
		/// </summary>
		/// <param name="mode">work mode</param>
		/// <returns></returns>
		public bool SetMode(WorkingModes mode)
		{
			LogTopSession();

			bool ret = false;
			
			if (mode == WorkingModes.Protocol)
			{
				byte sequence = mSessionLayer.SequenceNumber;
				byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.SetProtocolWorkMode, new byte[]{ChipType, sequence});
				if (response.Length == 2)
				{
					ret = ((response[0] == (byte)SpiCommandRetrunValues.Ok || response[0] == (byte)SpiCommandRetrunValues.OkLockBitDetected) && response[1] == sequence);
				}
			}
			else if (mode == WorkingModes.Library)
			{
				byte sequence = mSessionLayer.SequenceNumber;
				byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.SetLibraryWorkMode, new byte[]{ChipType, sequence});
				if (response.Length == 2)
				{
					ret = ((response[0] == (byte)SpiCommandRetrunValues.Ok || response[0] == (byte)SpiCommandRetrunValues.OkLockBitDetected) && response[1] == sequence);
				}
			}
			return ret;
		}

		/// <summary>Sets the modem bit</summary>
		public bool SetModemBits()
		{
			LogTopSession();

			bool ret = false;

			byte sequence = mSessionLayer.SequenceNumber;
			byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.SetModemBit, new byte[]{ChipType, sequence});
			if (response.Length == 2)
			{
				ret = ((response[0] == (byte)SpiCommandRetrunValues.Ok || response[0] == (byte)SpiCommandRetrunValues.OkLockBitDetected) && response[1] == sequence);
			}
			
			return ret;
		}

		/// <summary>Returns the VersionInfo</summary>
		public VersionInfo GetVersion()
		{
			LogTopSession();

			byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.GetVersion, null);
			if (response != null)
			{
				UTF7Encoding utf7 = new UTF7Encoding();
				
				if (response.Length > 12)
				{
					Version.Version = utf7.GetString(response, 6, 6);
					if (Version.Version.EndsWith("\0"))
					{
						Version.Version = Version.Version.Remove(Version.Version.Length-1, 1);
						string versionString = Version.Version.Replace("Z-Wave", "").Trim();
						string[] versionParts = versionString.Split('.');
						byte major, minor;
						if (versionParts.Length == 2 && byte.TryParse(versionParts[0], out major) && byte.TryParse(versionParts[1], out minor))
						{
							Version.ZWaveProtocolVersion = major;
							Version.ZWaveProtocolSubVersion = minor;
						}
					}
					Version.Library = (Libraries)response[12];
				}
			}

			return Version;
		}

		/// <summary>Reads the application version and the supported Serial API commands</summary>
		public void GetCapabilities()
		{
			LogTopSession();

			byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.GetCapabilities, null);
			if (response.Length > 8)
			{
				Version.ZWaveApplicationVersion = response[0];
				Version.ZWaveApplicationSubVersion = response[1];

				byte[] capabilities = new byte[response.Length-8];
				for (int i = 0; i < capabilities.Length; ++i)
				{
					capabilities[i] = response[i+8];
				}
				CapabilityBitmask.Store(capabilities);
			}
		}

		/// <summary>Check if a command is supported</summary>
		/// <param name="commandId">Command Id to check</param>
		/// <returns>True if supported, false otherwise</returns>
		public bool IsSupportedSerialApiCommand(byte commandId)
		{
			return IsSupportedSerialApiCommand(commandId, false);
		}

		/// <summary>Check if a command is supported</summary>
		/// <param name="commandId">Command Id to check</param>
		/// <param name="throwException">Wheter or not to throw an exception if not supported</param>
		/// <returns>True if supported, false otherwise</returns>
		public bool IsSupportedSerialApiCommand(byte commandId, bool throwException)
		{
			if (!throwException)
			{
				return CapabilityBitmask.ZWaveNodeMaskNodeIn(commandId);
			}
			else
			{
				if (CapabilityBitmask.Length > 0 && !CapabilityBitmask.ZWaveNodeMaskNodeIn(commandId))
				{
					throw new Exception(((CommandTypes)commandId).ToString() + " is not implemented in the Z-Wave Device");
				}
				return true;
			}
		}

		/// <summary>
		/// Initialise the Serial Api Init Data.  
		/// Collect information on the devices which are configured on the module and 
		/// is controlled by the Serial Interface application. 
		/// </summary>
		public byte[] SerialApiInitData()
		{
			LogTopSession();

			byte[] request = null;
			if (this.IsSupportedSerialApiCommand((byte) CommandTypes.SerialApiInit, true))
			{
				request = this.SessionLayer.ExecuteRequest((byte)CommandTypes.SerialApiInit, null);

				this.SerialApiVersion = request[0];
				this.IsSlaveApi = ((request[1] & 0x01) != 0x00) ? true : false;
				byte len = request[2];
				if (request.Length > len + 4)
				{
					this.ChipType = request[len + 3];
					this.ChipRevision = request[len + 4];
				}
			}

			return request;
		}

		/// <summary>Starts the bootloader mode on the device</summary>
		/// <param name="enable">go into bootloader</param>
		/// <returns></returns>
		public bool SetBootLoaderMode(bool enable)
		{
			LogTopSession();

			bool ret = false;

			if (enable)
			{
				byte sequence = mSessionLayer.SequenceNumber;
				byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.ControlMessage, new byte[]{sequence});
				if (response.Length == 2 && response[0] == (byte)SpiCommandRetrunValues.Ok && response[1] == sequence)
				{
					Thread.Sleep(250);
					byte checksum = 0xFF;
					byte[] serialStream = new byte[4];
					serialStream[0] = 0xA5;
					serialStream[1] = 0xFE;
					serialStream[2] = 0x1A;
					serialStream[3] = 0x56;
					for (int i = 0; i < serialStream.Length; ++i)
					{
						checksum = (byte)(checksum ^ serialStream[i]);
					}
					sequence = mSessionLayer.SequenceNumber;
					response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.ControlMessage, new byte[]{serialStream[0], serialStream[1], serialStream[2], serialStream[3], checksum, sequence});
					if (response.Length == 2 && response[0] == (byte)SpiCommandRetrunValues.Ok && response[1] == sequence)
					{
						ret = true;
					}
				}
			}
			else
			{
				byte sequence = mSessionLayer.SequenceNumber;
				byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.SetSerialMode, new byte[]{sequence});
				if (response.Length == 2 && response[0] == (byte)SpiCommandRetrunValues.Ok && response[1] == sequence)
				{
					ret = true;
				}
			}
			return ret;
		}

		/// <summary>Gets the current version of the device's firmware</summary>
		/// <param name="version">version</param>
		/// <param name="revision">revision</param>
		/// <returns>True if received</returns>
		public bool GetCurrentFirmwareVersion(out int version, out int revision)
		{
			LogTopSession();

			bool ret = false;
			version = 0;
			revision = 0;
			byte sequence = mSessionLayer.SequenceNumber;
			byte[] response = mSessionLayer.ExecuteRequest((byte)Pridevex.ZWave.Enums.CommandTypes.GetCurrentFwVersion, new byte[]{sequence});
			if (response.Length == 3 && response[2] == sequence)
			{
				version = response[0];
				revision = response[1];
				ret = true;
			}

			return ret;
		}

		/// <summary>Calculate Write Cycle based on MCU Clock</summary>
		public byte CalculateWriteCycle()
		{
			return CalculateWriteCycle(-1f);
		}

		/// <summary>Calculate Write Cycle based on given MCU Clock</summary>
		/// <param name="xtalFrequencyMHz">The device clock rate in Mhz. Leave blank for default value depending on the type of the device (Written on Flashing Window in white box where it's says: AA 55 Ah 25Th 02h DevType MCUClk F_MISO or something like that)</param>
		/// <returns>The calculated write cycle</returns>
		public byte CalculateWriteCycle(float xtalFrequencyMHz)
		{
			byte cycle = 0;

			if (ChipType == 0x01)
			{
				if (xtalFrequencyMHz == -1f)  
				{
					xtalFrequencyMHz = 7.3f;
				}
                                           
				cycle = (byte)(30 * xtalFrequencyMHz / 16);
			}
			else if (ChipType == 0x02 || ChipType == 0x03)
			{
				if (xtalFrequencyMHz == -1f)  
				{
					xtalFrequencyMHz = 32;	//32768 * 1000 * / 1024;
				}

				cycle = (byte)(30 * xtalFrequencyMHz /  64);
			}

			return cycle;
		}

		/// <summary>
		/// Request a random binary byte stream with the encryption level defined in the Firmware.
		/// </summary>
		/// <param name="randomBytes">Number of random bytes to request (Maximum 32 bytes)</param>
		/// <returns>Random bytes</returns>
		public byte[] GetRandomNumber(int randomBytes)
		{
			LogTopSession();

			byte[] request = null;

			if (randomBytes > 32)
				throw new ApplicationLayerException("You can request a maximum of 32 bytes of random data per call");

			if (this.IsSupportedSerialApiCommand((byte)CommandTypes.GetRandomWord, true))
			{
				request = this.SessionLayer.ExecuteRequest((byte)CommandTypes.GetRandomWord, new byte[] {(byte) randomBytes});
			}

			return request;
		}

		/// <summary>
		/// Send Node information frame.
		/// </summary>
		/// <param name="destination">specifying the destination for the Node information frame</param>
		/// <param name="txOptions">Transmit option</param>
		/// <returns>the transmission status</returns>
		public TransmitStatuses SendNodeInformation(byte destination, TransmitOptions txOptions)
		{
			LogTopSession();

			byte[] request = null;
			if (this.IsSupportedSerialApiCommand((byte)CommandTypes.SendNodeInformation, true))
			{
				request = this.SessionLayer.ExecuteRequest((byte)CommandTypes.SendNodeInformation, new byte[] {destination, (byte)txOptions, this.SessionLayer.SequenceNumber});
			}

			if (request != null && request.Length > 1)
			{
				return (TransmitStatuses)request[1];
			}
			else
			{
				return TransmitStatuses.TransmitOptionNotAck;
			}	
		}

		/// <summary>
		/// Sets the Learn Mode
		/// </summary>
		/// <param name="learnMode">Enable or disable learn mode</param>
		/// <returns></returns>
		public virtual LearnMode SetLearnMode(bool learnMode)
		{
			return LearnMode.Disable;	
		}

		/// <summary>
		/// Set Default
		/// </summary>
		public virtual void SetDefault()
		{
		}

		/// <summary>
		///  Adds a node info frame to the transmit queue.
		/// </summary> 
		public void SetNodeInformation(bool isListening, byte generic, byte specific, byte[] nodeParameter)
		{
			LogTopSession();
			if (nodeParameter == null)
				throw new ArgumentNullException("nodeParm");

			if (this.IsSupportedSerialApiCommand((byte)CommandTypes.ApplicationNodeInfo, true))
			{
				byte[] request = new byte[nodeParameter.Length + 4];
				if (isListening == true)
					request[0] = 0x01;
				else
					request[0] = 0x00;
				request[1] = generic;
				request[2] = specific;
				request[3] = (byte)nodeParameter.Length;
				for (int i = 0; i < nodeParameter.Length; ++i)
				{
					request[i+4] = nodeParameter[i];
				}

				this.SessionLayer.ExecuteNonRequest((byte)CommandTypes.ApplicationNodeInfo, request);
			}
		}

		/// <summary>
		///  Enable or Disable RF receiver on Serialport.
		/// </summary> 
		public bool SetRFReceiveMode(byte mode)
		{
			LogTopSession();

			byte[] request = null;
			if (this.IsSupportedSerialApiCommand((byte)CommandTypes.SetRFReceiveMode, true))
			{
				request = this.SessionLayer.ExecuteRequest((byte)CommandTypes.SetRFReceiveMode, new byte[] {mode});
			}

			if (request != null && request.Length > 0)
			{
				if (request[0] != 0x00)
					return true;
				else
					return false;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Sends a test frame
		/// </summary>
		/// <param name="nodeId">node id to do RFPower test</param>
		/// <param name="powerLevel">Power level to use</param>
		/// <returns>Transmit status</returns>	
		public TransmitStatuses SendTestFrame(byte nodeId, PowerLevels powerLevel)
		{
			LogTopSession();

			TransmitStatuses status = TransmitStatuses.TransmitOptionNotAck;
			if (this.IsSupportedSerialApiCommand((byte)CommandTypes.RFPowerLevelSet, true))
			{
				List<byte[]> result = this.mSessionLayer.ExecuteRequest((byte)CommandTypes.RFPowerLevelSet, 2, (int)this.SessionLayer.RequestTimeout.TotalMilliseconds, new byte[] {nodeId, (byte)powerLevel, mSessionLayer.SequenceNumber});
				if (result.Count == 2 && result[1] != null && result[1].Length > 1)
				{
					status = (TransmitStatuses)result[1][1];
				}
			}

			return status;
		}

		/// <summary>
		/// Enable or Disable Sleep mode
		/// </summary>
		/// <param name="mode">Sleep mode</param>
		/// <param name="intEnable">Wakeup interrupt is enable(nonzero) or disabled(zero). The interrupt to use on the Z-Wave module to 
		/// wake up the host processor.</param>
		public void SetSleepMode(SleepMode mode, byte intEnable)
		{
			LogTopSession();

			if (this.IsSupportedSerialApiCommand((byte) CommandTypes.SetSleepMode, true))
			{
				// Build the command request
				this.SessionLayer.ExecuteNonRequest((byte) CommandTypes.SetSleepMode, new byte[] {(byte) mode, intEnable});
			}
		}

		/// <summary>
		/// Set timeout from host to module.
		/// </summary>
		/// <param name="acknowledgeTimeout">Acknowledge timeout in 10 mili second steps, default 1500 ms (0x96)</param>
		/// <param name="timeout">Normal timeout in 10 mili second steps, default 1000 ms (0x64).</param>
		public byte[] SerialApiSetTimeouts(byte acknowledgeTimeout, byte timeout)
		{
			LogTopSession();

			byte[] request = null;
			if (this.IsSupportedSerialApiCommand((byte) CommandTypes.SerialApiSetTimeouts, true))
			{
				request = this.SessionLayer.ExecuteRequest((byte) CommandTypes.SerialApiSetTimeouts, new byte[] {acknowledgeTimeout, timeout});
			}

			return request;
		}

		/// <summary>
		/// This function can be used to have a asleep node rediscovered, die after they have been associated with another node, 
		/// and the new node needs to communicate or retrieve information of the rediscovered node.
		/// </summary>
		/// <param name="nodeId">The node to be rediscovered</param>
		/// <returns>the status of the network-rediscovery</returns>
		/// <remarks>only supported on certain z-wave hardware and software interfaces</remarks>
		public RediscoveryNeededReturnValues RediscoveryNeeded(byte nodeId)
		{
			LogTopSession();

			RediscoveryNeededReturnValues status;
			if (this.IsSupportedSerialApiCommand((byte) CommandTypes.RediscoveryNeeded, true))
			{
				List<byte[]> data = this.SessionLayer.ExecuteRequest((byte) CommandTypes.RediscoveryNeeded, 3, 60 * 1000, new byte [] {nodeId, this.SessionLayer.SequenceNumber});

				if (data.Count > 1 && data[1] != null && data[1].Length > 0)
				{
					Tools._writeDebugDiagnosticMessage(Tools.ToHexString(data[1]), true, true);
					status = (RediscoveryNeededReturnValues) data[1][0];
					if (data.Count > 2 && data[2] != null && data[2].Length > 0
						&& status == RediscoveryNeededReturnValues.Done)
					{
						status = (RediscoveryNeededReturnValues) data[2][0];
					}
				}
				else
				{
					Tools._writeDebugDiagnosticMessage("response count = " + data.Count, true, true);
					throw new InvalidResponseSerialApiException();
				}
			}
			else
			{
				throw new NotSupportedCommandSerialApiException();
			}
			return status;
		}

		/// <summary>Allows the current SUC node to add/delete nodes and/or update existing nodes in the network</summary>
		/// <returns>the status of the network-update</returns>
		/// <remarks>only supported on certain z-wave hardware and software interfaces</remarks>
		public RequestNetworkUpdateStatuses RequestNetworkUpdate()
		{
			LogTopSession();

			RequestNetworkUpdateStatuses status;
			if (this.IsSupportedSerialApiCommand((byte)CommandTypes.RequestNetworkUpdate, true))
			{
				List<byte[]> data = this.SessionLayer.ExecuteRequest((byte)CommandTypes.RequestNetworkUpdate, 2, (int)this.SessionLayer.RequestTimeout.TotalMilliseconds, new byte [] {this.SessionLayer.SequenceNumber});
				
				if (data.Count == 2 && data[1] != null && data[1].Length > 1)
				{
					Tools._writeDebugDiagnosticMessage(Tools.ToHexString(data[1]), true, true);
					status = (RequestNetworkUpdateStatuses)data[1][1];
				}
				else
				{
					Tools._writeDebugDiagnosticMessage("response count = " + data.Count, true, true);
					throw new InvalidResponseSerialApiException();
				}
			}
			else
			{
				throw new NotSupportedCommandSerialApiException();
			}
			return status;
		}

		#endregion

		#region IDisposable Members

		/// <summary>
		/// Does the device have to be disposed ?
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		#endregion

		#region Protected Methods

		/// <summary>
		/// Dispose
		/// </summary>
		/// <param name="disposing">Force disposing</param>
		protected virtual void Dispose
			(
			bool disposing
			)
		{
			// Verify if it was properly disposed
			if (disposing && SessionLayer != null)
			{
				SessionLayer.ResponseReceived -=
					new ResponseReceivedEventHandler(this.OnSessionLayerResponseReceived);
			}
		}

		#endregion

		#region IComparable<IDevice> Members
		
		/// <summary>
		/// Compare a Device
		/// </summary>
		public int CompareTo(IDevice other)
		{
			if (this.Id < other.Id)
			{
				return -1;
			}
			else if (this.Id > other.Id)
			{
				return +1;
			}
			else
			{
				return 0;
			}
		}
		
		#endregion

		#region IEquatable<IDevice> Members

		/// <summary>
		/// Equals of a Device
		/// </summary>
		public bool Equals(IDevice other)
		{
			if (this.Id == other.Id)
				return true;
			else
				return false;
		}

		#endregion
	}
}
