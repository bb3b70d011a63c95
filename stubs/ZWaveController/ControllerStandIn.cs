/*
 * Stand-in for a Z-Wave controller on a TCP port, which this machine does not have. It acknowledges
 * the serial API frames it gets and answers the requests the library's example and tests send,
 * from a small node table: version and library type, init data, capabilities, memory id, node
 * protocol info, node info, send data (a Basic or Binary Switch Set changes the node's level, a
 * Get is answered with its Report), add and remove node, and the SUC node id.
 *
 *     mono ZWaveController.exe PORT [LIBRARY]
 *
 * listens on 127.0.0.1:PORT; LIBRARY is the library type it reports (2, a controller, by default).
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace ZWaveController
{
	public class ControllerStandIn
	{
		const byte SOF = 0x01, ACK = 0x06, REQUEST = 0x00, RESPONSE = 0x01;
		static readonly byte[] HomeId = { 0xC0, 0xFF, 0xEE, 0x01 };
		const byte OwnId = 1;

		class Node
		{
			public byte Capability, Basic, Generic, Specific, Level;
			public byte[] Classes;
		}

		readonly Dictionary<byte, Node> nodes = new Dictionary<byte, Node>
		{
			[1] = new Node { Capability = 0x80, Basic = 0x02, Generic = 0x02, Specific = 0x01, Classes = new byte[0] },
			[2] = new Node { Capability = 0x80, Basic = 0x04, Generic = 0x10, Specific = 0x01, Classes = new byte[] { 0x25, 0x27, 0x72, 0x86 } },
			[5] = new Node { Capability = 0x00, Basic = 0x04, Generic = 0x21, Specific = 0x01, Classes = new byte[] { 0x31, 0x80, 0x84, 0x86 } },
		};
		/// <summary>The node that a started inclusion adds.</summary>
		readonly Node included = new Node { Capability = 0x80, Basic = 0x04, Generic = 0x11, Specific = 0x01, Classes = new byte[] { 0x26, 0x27, 0x86 } };
		readonly TcpListener listener;
		readonly byte library;

		public ControllerStandIn(int port, byte library)
		{
			this.library = library;
			listener = new TcpListener(IPAddress.Loopback, port);
		}

		public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;

		/// <summary>Listens, and serves each connection on a thread of its own.</summary>
		public void Start()
		{
			listener.Start();
			new Thread(() =>
			{
				try
				{
					while (true)
					{
						TcpClient client = listener.AcceptTcpClient();
						new Thread(() => Serve(client)) { IsBackground = true }.Start();
					}
				}
				catch (SocketException)
				{
					// stopped
				}
			}) { IsBackground = true }.Start();
		}

		public void Stop()
		{
			listener.Stop();
		}

		void Serve(TcpClient client)
		{
			using (client)
			{
				Stream stream = client.GetStream();
				try
				{
					while (true)
					{
						int b = stream.ReadByte();
						if (b < 0) return;
						if (b != SOF) continue;   // ACK, NAK and CAN of the host need no answer
						int length = stream.ReadByte();
						byte[] frame = new byte[length + 2];
						frame[0] = SOF;
						frame[1] = (byte)length;
						for (int i = 2; i < frame.Length; i++)
						{
							frame[i] = (byte)stream.ReadByte();
						}
						if (Checksum(frame) != frame[frame.Length - 1]) continue;
						stream.WriteByte(ACK);
						byte[] payload = frame.Skip(4).Take(length - 3).ToArray();
						lock (nodes)
						{
							foreach (byte[] answer in Answer(frame[3], payload))
							{
								stream.Write(answer, 0, answer.Length);
							}
						}
					}
				}
				catch (IOException)
				{
				}
			}
		}

		static byte Checksum(byte[] frame)
		{
			byte checksum = 0xFF;
			for (int i = 1; i < frame.Length - 1; i++) checksum ^= frame[i];
			return checksum;
		}

		static byte[] Frame(byte type, byte command, params byte[] payload)
		{
			byte[] frame = new byte[payload.Length + 5];
			frame[0] = SOF;
			frame[1] = (byte)(payload.Length + 3);
			frame[2] = type;
			frame[3] = command;
			payload.CopyTo(frame, 4);
			frame[frame.Length - 1] = Checksum(frame);
			return frame;
		}

		/// <summary>Bit id-1 stands for id, as the serial API's node and function bitmasks have it.</summary>
		static void SetBit(byte[] mask, byte id) => mask[(id - 1) / 8] |= (byte)(1 << ((id - 1) % 8));

		static byte At(byte[] payload, int index) => index < payload.Length ? payload[index] : (byte)0;

		IEnumerable<byte[]> Answer(byte command, byte[] p)
		{
			Node node;
			switch (command)
			{
				case 0x15: // version
					yield return Frame(RESPONSE, command, "Z-Wave 2.78\0".Select(c => (byte)c).Concat(new[] { library }).ToArray());
					break;
				case 0x02: // init data: the node list as a bitmask
					byte[] mask = new byte[29];
					foreach (byte id in nodes.Keys) SetBit(mask, id);
					yield return Frame(RESPONSE, command, new byte[] { 5, 0x08, 29 }.Concat(mask).Concat(new byte[] { 3, 1 }).ToArray());
					break;
				case 0x07: // capabilities: the functions answered here
					byte[] functions = new byte[32];
					foreach (byte f in new byte[] { 0x02, 0x05, 0x07, 0x13, 0x15, 0x20, 0x41, 0x4A, 0x4B, 0x56, 0x60 }) SetBit(functions, f);
					yield return Frame(RESPONSE, command, new byte[] { 1, 0, 0x00, 0x86, 0x00, 0x01, 0x00, 0x01 }.Concat(functions).ToArray());
					break;
				case 0x05: // controller capabilities: real primary
					yield return Frame(RESPONSE, command, 0x08);
					break;
				case 0x20: // memory id
					yield return Frame(RESPONSE, command, HomeId.Concat(new[] { OwnId }).ToArray());
					break;
				case 0x56: // SUC node id
					yield return Frame(RESPONSE, command, OwnId);
					break;
				case 0x41: // node protocol info; all zero for a node that is not in the network
					yield return nodes.TryGetValue(At(p, 0), out node)
						? Frame(RESPONSE, command, node.Capability, 0x16, 0x00, node.Basic, node.Generic, node.Specific)
						: Frame(RESPONSE, command, 0, 0, 0, 0, 0, 0);
					break;
				case 0x60: // node info, through an application update
					if (nodes.TryGetValue(At(p, 0), out node))
					{
						yield return Frame(RESPONSE, command, 1);
						yield return Frame(REQUEST, 0x49, new byte[] { 0x82, At(p, 0), (byte)(3 + node.Classes.Length), node.Basic, node.Generic, node.Specific }.Concat(node.Classes).ToArray());
					}
					else
					{
						yield return Frame(RESPONSE, command, 0);
						yield return Frame(REQUEST, 0x49, 0x81, 0, 0);
					}
					break;
				case 0x13: // send data: node, length, data, options, callback id
					byte length = At(p, 1);
					byte[] data = p.Skip(2).Take(length).ToArray();
					byte callback = At(p, 2 + length + 1);
					bool known = nodes.TryGetValue(At(p, 0), out node) && At(p, 0) != OwnId;
					yield return Frame(RESPONSE, command, 1);
					yield return Frame(REQUEST, command, callback, (byte)(known ? 0x00 : 0x01));
					if (known && data.Length >= 2 && (data[0] == 0x20 || data[0] == 0x25))
					{
						if (data[1] == 0x01) node.Level = At(data, 2);
						if (data[1] == 0x02) yield return Frame(REQUEST, 0x04, 0x00, At(p, 0), 3, data[0], 0x03, node.Level);
					}
					break;
				case 0x4A: // add node: mode, callback id
					byte addCallback = At(p, 1);
					if ((At(p, 0) & 0x0F) == 1)
					{
						byte id = (byte)Enumerable.Range(2, 230).First(i => !nodes.ContainsKey((byte)i));
						nodes[id] = new Node { Capability = included.Capability, Basic = included.Basic, Generic = included.Generic, Specific = included.Specific, Classes = included.Classes };
						yield return Frame(REQUEST, command, addCallback, 1, 0, 0);
						yield return Frame(REQUEST, command, addCallback, 2, 0, 0);
						yield return Frame(REQUEST, command, new byte[] { addCallback, 3, id, (byte)(3 + included.Classes.Length), included.Basic, included.Generic, included.Specific }.Concat(included.Classes).ToArray());
						yield return Frame(REQUEST, command, addCallback, 5, id, 0);
					}
					else if (At(p, 0) == 5)
					{
						yield return Frame(REQUEST, command, addCallback, 6, 0, 0);
					}
					break;
				case 0x4B: // remove node: the highest node but this controller leaves
					byte removeCallback = At(p, 1);
					if ((At(p, 0) & 0x0F) == 1)
					{
						byte id = nodes.Keys.Where(i => i != OwnId).DefaultIfEmpty((byte)0).Max();
						nodes.Remove(id);
						yield return Frame(REQUEST, command, removeCallback, 1, 0, 0);
						yield return Frame(REQUEST, command, removeCallback, 2, 0, 0);
						yield return Frame(REQUEST, command, removeCallback, 3, id, 0);
						yield return Frame(REQUEST, command, removeCallback, 6, id, 0);
					}
					break;
			}
		}

		public static void Main(string[] args)
		{
			ControllerStandIn controller = new ControllerStandIn(int.Parse(args[0]), args.Length > 1 ? byte.Parse(args[1]) : (byte)2);
			controller.Start();
			Console.WriteLine("Z-Wave controller stand-in on 127.0.0.1:" + controller.Port);
			Thread.Sleep(Timeout.Infinite);
		}
	}
}
