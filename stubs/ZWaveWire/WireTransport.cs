/*
 * Stand-in for the serial wire to a Z-Wave device, which this machine does not have: an
 * ITransportLayer that keeps what the library writes and hands the library the bytes the device
 * side sends.
 */
using System.Collections.Generic;
using Pridevex.ZWave;
using Pridevex.ZWave.Events;

namespace ZWaveWire
{
	public class WireTransport : ITransportLayer
	{
		public event DataReceivedEventHandler DataReceived;

		/// <summary>Each write of the library, in order.</summary>
		public List<byte[]> Written { get; } = new List<byte[]>();

		public void Open(string portName)
		{
		}

		public void Close()
		{
		}

		public int Write(byte[] data)
		{
			lock (Written)
			{
				Written.Add(data);
			}
			return data.Length;
		}

		/// <summary>The device side sends these bytes.</summary>
		public void Send(params byte[] data)
		{
			DataReceived?.Invoke(new DataReceivedEventArgs(data));
		}
	}
}
