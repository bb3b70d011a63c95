/*
 * A transport over TCP: the library's ITransportLayer on top of SocketAsyncClient, for a device
 * reached as "address:port".
 */
using Pridevex.ZWave.Events;

namespace Pridevex.ZWave.SerialPortTransport
{
	public class SocketTransport : ITransportLayer
	{
		private readonly SocketAsyncClient mClient = new SocketAsyncClient();

		public event DataReceivedEventHandler DataReceived;

		public SocketTransport()
		{
			mClient.DataReceived += (sender, args) => DataReceived?.Invoke(new DataReceivedEventArgs(args.Data));
		}

		/// <param name="portName">The device's "address:port".</param>
		public void Open(string portName)
		{
			mClient.Connect(portName);
		}

		public void Close()
		{
			mClient.Close();
		}

		public int Write(byte[] data)
		{
			mClient.Send(data);
			return data.Length;
		}
	}
}
