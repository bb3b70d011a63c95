/*
 * Drives a bridge controller stick through the session layer. Each public method logs the top
 * session, checks that the stick supports the function ID, packs its arguments into a byte array,
 * and hands it to SessionLayer. The call is either a request whose reply frames are decoded, or a
 * non-request with no result. Most payloads end with SessionLayer.SequenceNumber.
 * SetSlaveLearnMode also uses inherited state (the waitForEvent flag, the slaveLearnModeResult
 * buffer and a response signal), which it resets before sending.
 */
using System;
using System.Collections.Generic;

using Pridevex.ZWave.Exceptions;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Devices;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
	/// <summary>
	/// Class representing the bridge controller.
	/// </summary>
	public class BridgeController : Controller, IBridgeController
	{
		/// <summary>
		/// Function IDs this class sends directly instead of through FunctionClasses; 0xA0 serves
		/// both the five-argument SendSlaveNodeInformation and SetSlaveNodeInformation.
		/// </summary>
		private const byte FUNC_ID_SERIAL_API_SLAVE_NODE_INFO = 0xA0;
		private const byte FUNC_ID_ZW_SET_SLAVE_LEARN_MODE = 0xA4;

		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="sessionLayer">The object representing the session layer.</param>
        /// <param name="useExternalCommandClassesStorage">True to use the external storage file with command classes.</param>
		internal BridgeController(ISessionLayer sessionLayer, bool useExternalCommandClassesStorage)
            : base(sessionLayer, useExternalCommandClassesStorage)
		{
			
		}
		#endregion

		#region IBridgeController Members
		
		/// <summary>
		/// Sends data from a supporting application through the bridge controller to a node specified.
		/// </summary>
		/// <param name="sourceId">The slave sending the data.</param>
		/// <param name="destinationId">The destination node id.</param>
		/// <param name="data">The data to send.</param>
		/// <param name="txOptions">The transmit options.</param>
		/// <returns>The transmit status.</returns>
		public TransmitStatuses SendSlaveData(byte sourceId, byte destinationId, byte[] data, TransmitOptions txOptions)
		{
			LogTopSession();
            IsSupportedSerialApiCommand(FunctionClasses.FUNC_ID_ZW_SEND_SLAVE_DATA, true);
			
			// For n data bytes the array is n + 6 long: source, destination, index 2 left at zero,
			// n, the data from index 4, then transmit options and sequence number in the last two
			// slots. With n = 3 that is 9 bytes: data at 4 to 6, options at 7, sequence at 8.
			byte[] args = new byte[data.Length + 6];
			
			args[0] = sourceId;
			args[1] = destinationId;
			// The cast keeps only the low 8 bits, so a 256-byte payload is announced as length 0
			// while all 256 bytes are still copied.
			args[3] = (byte)data.Length;
			
			// Add the data to be send.
			for (int i = 0; i < data.Length; i++)
			{
				args[i + 4] = data[i];
			}
			// Transmit options.
			args[args.Length - 2] = (byte)txOptions;
			// The sequence number.
			args[args.Length - 1] = SessionLayer.SequenceNumber;

            List<byte[]> returnParams = SessionLayer.ExecuteRequest(FunctionClasses.FUNC_ID_ZW_SEND_SLAVE_DATA, 2, (int)SessionLayer.RequestTimeout.TotalMilliseconds, args);
			
			// Byte 1 of the second reply frame is taken as the transmit status. Fewer frames, more
			// frames or a frame shorter than two bytes are all reported as TransmitErrorNoAck
			// rather than thrown.
			if ((returnParams.Count == 2) && (returnParams[1].Length > 1))
			{
				return (TransmitStatuses)returnParams[1][1];
			}
			else
			{
				return TransmitStatuses.TransmitErrorNoAck;
			}
		}
		
		/// <summary>
		/// Sends node information from a bridge controlling application to a destination.
		/// </summary>
		/// <param name="sourceId">The source node id.</param>
		/// <param name="destinationId">The receiving node id.</param>
		/// <param name="txOptions">The transmit options.</param>
		/// <returns>The transmit status.</returns>
		public TransmitStatuses SendSlaveNodeInformation(byte sourceId, byte destinationId, TransmitOptions txOptions)
		{
			LogTopSession();
			
			IsSupportedSerialApiCommand(FunctionClasses.FUNC_ID_ZW_SEND_SLAVE_NODE_INFO,true);
			
			// Fixed four-byte payload: source, destination, transmit options at index 2 and
			// sequence number at index 3. The reply is decoded as in SendSlaveData.
			byte[] args = new byte[4];
			
			args[0] = sourceId;
			args[1] = destinationId;
			// Transmit options.
			args[args.Length - 2] = (byte)txOptions;
			
			// The sequence number.
			args[args.Length - 1] = SessionLayer.SequenceNumber;
			
			List<byte[]> returnParams = SessionLayer.ExecuteRequest(FunctionClasses.FUNC_ID_ZW_SEND_SLAVE_NODE_INFO, 2,(int)SessionLayer.RequestTimeout.TotalMilliseconds, args);
			
			if ((returnParams.Count == 2) && (returnParams[1].Length > 1))
			{
				return (TransmitStatuses)returnParams[1][1];
			}
			
			else
			{
                return TransmitStatuses.TransmitErrorNoAck;
			}
		}
		
		/// <summary>
		/// Transmits node information form a bridge controlling application to a sub-set of nodes spcified.
		/// </summary>
		/// <param name="nodeId">The node ID.</param>
		/// <param name="listening">Is listening.</param>
		/// <param name="generic">The generic type.</param>
		/// <param name="specific">The specific type.</param>
		/// <param name="nodeParameter">Node parameters.</param>
		public void SendSlaveNodeInformation(byte nodeId, bool listening, byte generic, byte specific, byte[] nodeParameter)
		{
			LogTopSession();
			
			if (nodeParameter == null)
			{
				throw new ArgumentNullException("nodeParm");
			}
			
			byte[] args;
			
            if (IsSupportedSerialApiCommand(FUNC_ID_SERIAL_API_SLAVE_NODE_INFO, true))
            {
                // For n parameter bytes the payload is n + 6 long: node, listening as 1 or 0,
                // generic, specific, n, the parameters from index 5, then the sequence number
                // last. With n = 2 that is 8 bytes: parameters at 5 and 6, sequence at 7.
                args = new byte[nodeParameter.Length + 6];

                args[0] = nodeId;
                args[1] = listening ? (byte)1 : (byte)0;
                args[2] = generic;
                args[3] = specific;
                args[4] = (byte)nodeParameter.Length;

                for (int i = 0; i < nodeParameter.Length; i++)
                {
                    args[i + 5] = nodeParameter[i];
                }

                // The sequence number.
                args[args.Length - 1] = SessionLayer.SequenceNumber;

                // Sent as a non-request, so no reply is read; if the command is unsupported
                // nothing is sent.
                SessionLayer.ExecuteNonRequest(FUNC_ID_SERIAL_API_SLAVE_NODE_INFO, args);
            }
		}
		
		/// <summary>
		/// Sets the learn mode of a virtual slave node.
		/// </summary>
		/// <param name="nodeId">The node ID.</param>
		/// <param name="learnMode">The modality to be used.</param>
		/// <returns>The result of the learn mode request.</returns>
		public byte[] SetSlaveLearnMode(byte nodeId, SlaveLearnMode learnMode)
		{
			LogTopSession();

            // Both fields are inherited. Clearing the result means null is returned unless
            // something fills it during this call, never an earlier call's bytes.
            this.waitForEvent = true;
            this.slaveLearnModeResult = null;

            // Reset before sending so the wait in the assign branch is not met by a signal left
            // over from an earlier call.
            ResetSignalResponseReceived();

			switch (learnMode)
			{
				// The assign modes send a non-request and then wait on the response signal with
				// 0x3E8 (1000). This branch never assigns slaveLearnModeResult itself, so the
				// method returns whatever the inherited field holds after the wait.
				case SlaveLearnMode.SlaveLearnModeAssignIds:
				case SlaveLearnMode.SlaveLearnModeAssignReturnRoute:
					
					if (IsSupportedSerialApiCommand(FUNC_ID_ZW_SET_SLAVE_LEARN_MODE, true))
					{
                        SessionLayer.ExecuteNonRequest(FUNC_ID_ZW_SET_SLAVE_LEARN_MODE, new byte[] { nodeId, Convert.ToByte(learnMode), SessionLayer.SequenceNumber });
					}
					WaitOneSignalResponseReceived(1000, true);
					// Here the sequence number was not auto-incremented, so it has to be done now to synchronize the session layer.
					// Otherwise if right after this operation there is another operation requiring to know the session layer's
					// sequence number (e.g. find indication status), then the sequence number used to asociate the response
					// with the current request is not correct.
                    SessionLayer.IsAutoIncrementSequenceNumber = true;
					break;
					
				// Enable and disable use the request form, and its reply bytes become the result.
				// Any other SlaveLearnMode value sends nothing and returns null.
				case SlaveLearnMode.SlaveLearnModeDisable:
				case SlaveLearnMode.SlaveLearnModeEnable:
					
					if (IsSupportedSerialApiCommand(FUNC_ID_ZW_SET_SLAVE_LEARN_MODE, true))
					{
                        this.slaveLearnModeResult = SessionLayer.ExecuteRequest(FUNC_ID_ZW_SET_SLAVE_LEARN_MODE, new byte[] { nodeId, Convert.ToByte(learnMode), SessionLayer.SequenceNumber });
					}
					
					break;
			}

            this.waitForEvent = false;

			// The result is the assigned ID.
			return slaveLearnModeResult;
		}
		
		
		/// <summary>
		/// Retrieves the list of virtual node IDs served by the bridge.
		/// </summary>
		/// <returns>List of virtual node IDs.</returns>
		public NodeMask GetVirtualNodes()
		{
			LogTopSession();
			
			NodeMask nodeList = null;
			
			// Returns null when unsupported; otherwise the reply to an empty payload is wrapped in
			// a NodeMask.
			if (IsSupportedSerialApiCommand(FunctionClasses.FUNC_ID_ZW_GET_VIRTUAL_NODES, true))
			{
				byte[] nodeArray = SessionLayer.ExecuteRequest(FunctionClasses.FUNC_ID_ZW_GET_VIRTUAL_NODES, new byte[0]);
				nodeList = new NodeMask(nodeArray);
			}
			
			return nodeList;
		}
		
		/// <summary>
		/// Transmits node information from a bridge controlling application to a sub-set of nodes spcified.
		/// </summary>
		/// <param name="nodeId">The nodeId to transmit the node information to.</param>
		/// <param name="listening">Is listening.</param>
		/// <param name="generic">The generic type.</param>
		/// <param name="specific">The specific type.</param>
		/// <param name="nodeParameter">Node parameters.</param>
		public void SetSlaveNodeInformation( byte nodeId, byte listening, byte generic, byte specific, byte[] nodeParameter)
		{
			LogTopSession();
			
			// Unlike the five-argument SendSlaveNodeInformation, this payload carries no sequence
			// number and passes listening as given. A null nodeParameter throws
			// NullReferenceException at Length, before the support check.
			List<byte> data = new List<byte>();
			
			data.Add(nodeId);
			data.Add(listening);
			data.Add(generic);
			data.Add(specific);
			data.Add((byte)nodeParameter.Length);
			data.AddRange(nodeParameter);
			
			// Confirm that thes API command is supported.
			if (IsSupportedSerialApiCommand(FUNC_ID_SERIAL_API_SLAVE_NODE_INFO, true))
			{
				SessionLayer.ExecuteNonRequest(FUNC_ID_SERIAL_API_SLAVE_NODE_INFO, data.ToArray());
			}
		}
		#endregion
	}
}
