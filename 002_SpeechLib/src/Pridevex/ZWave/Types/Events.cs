/*
 * The library's events and their arguments.
 */
using System;
using System.Collections.Generic;
using Pridevex.ZWave.Devices;
using Pridevex.ZWave.Enums;

namespace Pridevex.ZWave.Events
{
	/// <summary>
	/// Each handler takes only its arguments, with no sender parameter as EventHandler has, so a
	/// handler cannot tell from the call which object raised it.
	/// </summary>
	public delegate void ResponseReceivedEventHandler(ResponseReceivedEventArgs args);
	public delegate void FrameReceivedEventHandler(FrameReceivedEventArgs args);
	public delegate void ExceptionReceivedEventHandler(ExceptionReceivedEventArgs args);
	public delegate void DataReceivedEventHandler(DataReceivedEventArgs args);
	public delegate void StatusChangedEventHandler(StatusChangedArgs args);
	public delegate void DeviceAppCommandHandlerEventHandler(DeviceAppCommandHandlerEventArgs args);
	public delegate void DeviceAppSlaveCommandHandlerEventHandler(DeviceAppSlaveCommandHandlerEventArgs args);
	public delegate void DeviceAppCommandHandler_BridgeEventHandler(DeviceAppCommandHandler_BridgeEventArgs args);
	public delegate void UnsolititedFrameReceivedEventHandler(UnsolititedFrameReceivedArgs args);
	public delegate void ControllerUpdatedEventHandler(ControllerUpdatedEventArgs args);
	public delegate void NodeStatusChangedEventHandler(NodeStatusChangedEventArgs args);
	public delegate void FailedNodeStatusChangedEventHandler(FailedNodeStatusChangedEventArgs args);
	public delegate void LearnModeStatusChangedEventHandler(LearnModeStatusChangedEventArgs args);

	/// <summary>A frame from the device: its function id, its payload and the whole frame from SOF on.</summary>
	public class ResponseReceivedEventArgs : EventArgs
	{
		/// <summary>
		/// SessionLayer builds one of these per received frame from the FrameReceivedEventArgs and
		/// passes on the same Data and FrameBuffer arrays. Data is also the array a waiting
		/// ExecuteRequest returns, so a handler that writes into it changes the bytes that caller
		/// sees.
		/// </summary>
		public ResponseReceivedEventArgs(byte commandType, byte[] data, byte[] frameBuffer)
		{
			CommandType = commandType;
			Data = data;
			FrameBuffer = frameBuffer;
		}
		public byte CommandType { get; private set; }
		public byte[] Data { get; private set; }
		public byte[] FrameBuffer { get; private set; }
	}

	public class FrameReceivedEventArgs : EventArgs
	{
		public FrameReceivedEventArgs(byte[] data, bool isHandled, byte commandType, byte[] frameBuffer)
		{
			Data = data;
			IsHandled = isHandled;
			CommandType = commandType;
			FrameBuffer = frameBuffer;
		}
		public byte[] Data { get; private set; }
		/// <summary>
		/// The only public setter among these arguments, so a handler can mark the frame as dealt
		/// with after it has been built.
		/// </summary>
		public bool IsHandled { get; set; }
		public byte CommandType { get; private set; }
		public byte[] FrameBuffer { get; private set; }
	}

	public class ExceptionReceivedEventArgs : EventArgs
	{
		/// <summary>
		/// Keeps the bytes involved next to the exception, both as given.
		/// </summary>
		public ExceptionReceivedEventArgs(byte[] data, Exception exception)
		{
			Data = data;
			Exception = exception;
		}
		public byte[] Data { get; private set; }
		public Exception Exception { get; private set; }
	}

	public class DataReceivedEventArgs : EventArgs
	{
		public DataReceivedEventArgs(byte[] data)
		{
			Data = data;
		}
		public byte[] Data { get; private set; }
	}

	public class StatusChangedArgs : EventArgs
	{
		/// <summary>
		/// Plain ints, so an enum status is cast to int going in and cast back when read.
		/// </summary>
		public StatusChangedArgs(int oldStatus, int newStatus)
		{
			OldStatus = oldStatus;
			NewStatus = newStatus;
		}
		public int OldStatus { get; private set; }
		public int NewStatus { get; private set; }
	}

	/// <summary>An application command from a node, with its parameters parsed by the command's definition.</summary>
	public class DeviceAppCommandHandlerEventArgs : EventArgs
	{
		/// <summary>
		/// Every value is stored as given; Frame and Parameters are the caller's objects, not
		/// copies, so later changes to them show through.
		/// </summary>
		public DeviceAppCommandHandlerEventArgs(byte[] frame, byte sourceNodeId, byte commandClass, byte commandKey, List<ParameterValue> parameters)
		{
			Frame = frame;
			SourceNodeId = sourceNodeId;
			CommandClass = commandClass;
			CommandKey = commandKey;
			Parameters = parameters;
		}
		public byte[] Frame { get; private set; }
		public byte SourceNodeId { get; private set; }
		public byte CommandClass { get; private set; }
		public byte CommandKey { get; private set; }
		public List<ParameterValue> Parameters { get; private set; }
	}

	/// <summary>
	/// Adds no members; only its type tells a slave command apart from the plain one.
	/// </summary>
	public class DeviceAppSlaveCommandHandlerEventArgs : DeviceAppCommandHandlerEventArgs
	{
		public DeviceAppSlaveCommandHandlerEventArgs(byte[] frame, byte sourceNodeId, byte commandClass, byte commandKey, List<ParameterValue> parameters)
			: base(frame, sourceNodeId, commandClass, commandKey, parameters)
		{
		}
	}

	public class DeviceAppCommandHandler_BridgeEventArgs : DeviceAppCommandHandlerEventArgs
	{
		/// <summary>
		/// Adds the destination node ids, kept as the caller's array; the base fields mean the same
		/// as in the plain command.
		/// </summary>
		public DeviceAppCommandHandler_BridgeEventArgs(byte[] frame, byte sourceNodeId, byte[] destinationNodeIds, byte commandClass, byte commandKey, List<ParameterValue> parameters)
			: base(frame, sourceNodeId, commandClass, commandKey, parameters)
		{
			DestinationNodeIds = destinationNodeIds;
		}
		public byte[] DestinationNodeIds { get; private set; }
	}

	public class UnsolititedFrameReceivedArgs : EventArgs
	{
		public UnsolititedFrameReceivedArgs(byte[] frameBuffer)
		{
			FrameBuffer = frameBuffer;
		}
		public byte[] FrameBuffer { get; private set; }
	}

	public class ControllerUpdatedEventArgs : EventArgs
	{
		/// <summary>
		/// Device may be any IDeviceInfo implementation, and Status holds the update's status byte
		/// as the enum.
		/// </summary>
		public ControllerUpdatedEventArgs(IDeviceInfo device, ApplicationControllerUpdateStatuses status)
		{
			Device = device;
			Status = status;
		}
		public IDeviceInfo Device { get; private set; }
		public ApplicationControllerUpdateStatuses Status { get; private set; }
	}

	/// <summary>A status a controller operation reports for a node, with the callback's payload.</summary>
	public class NodeStatusEventArgs<TStatus> : EventArgs
	{
		/// <summary>
		/// One base for the node status events, with TStatus fixing the status enum. CommandType is
		/// the CommandTypes enum, not the raw byte ResponseReceivedEventArgs carries, so a raw
		/// function byte must be cast when one of these is built.
		/// </summary>
		public NodeStatusEventArgs(byte[] data, byte nodeId, CommandTypes commandType, TStatus status)
		{
			Data = data;
			NodeId = nodeId;
			CommandType = commandType;
			Status = status;
		}
		public byte[] Data { get; private set; }
		public byte NodeId { get; private set; }
		public CommandTypes CommandType { get; private set; }
		public TStatus Status { get; private set; }
	}

	public class NodeStatusChangedEventArgs : NodeStatusEventArgs<NodeStatuses>
	{
		public NodeStatusChangedEventArgs(byte[] data, byte nodeId, CommandTypes commandType, NodeStatuses status)
			: base(data, nodeId, commandType, status)
		{
		}
	}

	public class FailedNodeStatusChangedEventArgs : NodeStatusEventArgs<FailedNodeStatus>
	{
		/// <summary>
		/// IsResponse is the only value added to the base, stored as given.
		/// </summary>
		public FailedNodeStatusChangedEventArgs(byte[] data, byte nodeId, CommandTypes commandType, FailedNodeStatus status, bool isResponse)
			: base(data, nodeId, commandType, status)
		{
			IsResponse = isResponse;
		}
		public bool IsResponse { get; private set; }
	}

	public class LearnModeStatusChangedEventArgs : NodeStatusEventArgs<LearnMode>
	{
		public LearnModeStatusChangedEventArgs(byte[] data, byte nodeId, CommandTypes commandType, LearnMode status)
			: base(data, nodeId, commandType, status)
		{
		}
	}
}
