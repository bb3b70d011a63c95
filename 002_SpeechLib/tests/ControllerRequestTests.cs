/*
 * Drives a Controller over a WireTransport, with each test playing the device. Exchange starts a
 * controller operation on a worker task, waits for its request frame on the wire, acknowledges it
 * and feeds back the answers; the test then checks what the request carried and what the operation
 * made of the answers. The application-command test sends an unsolicited frame instead and waits
 * on the raised event.
 */
using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Pridevex.ZWave;
using Pridevex.ZWave.Devices;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Events;
using Pridevex.ZWave.SerialPortApplication.Devices;
using Pridevex.ZWave.SerialPortFrame;
using Pridevex.ZWave.SerialPortSession;
using Xunit;
using ZWaveWire;

/// <summary>
/// A controller on the serial wire stand-in, the test answering as the device: what a request names
/// and how its answers are read.
/// </summary>
public class ControllerRequestTests
{
	/// <summary>
	/// Callback id put in the first payload byte of every callback frame the tests send back.
	/// </summary>
	const byte CallbackId = 1;
	readonly WireTransport wire = new WireTransport();
	readonly Controller controller;

	public ControllerRequestTests()
	{
		controller = new Controller(new SessionLayer(wire), false);
		controller.Open("wire");
	}

	static byte[] Frame(FrameTypes type, byte function, params byte[] payload)
	{
		return ((DataFrame)new FrameLayer().CreateDataFrame(type, function, payload)).GetFrameBuffer();
	}

	/// <summary>
	/// Runs the operation; once its request of the function is on the wire, the device acknowledges
	/// it and sends the answers. Gives the operation's result and the request's payload.
	/// </summary>
	Tuple<T, byte[]> Exchange<T>(Func<T> operation, byte function, params byte[][] answers)
	{
		int before;
		// WireTransport.Write adds to Written under this same lock, and the operation writes from
		// another thread, so every read of the list locks it.
		lock (wire.Written)
		{
			// Only frames written after this count are searched, so an earlier request with the
			// same function is not taken for this one.
			before = wire.Written.Count;
		}
		Task<T> task = Task.Run(operation);
		byte[] request = null;
		Assert.True(SpinWait.SpinUntil(() =>
		{
			lock (wire.Written)
			{
				// A data frame is SOF, length, type, function, payload, checksum, so byte 3 is the
				// function; the length check passes over one-byte ACK and NAK writes.
				request = wire.Written.Skip(before).FirstOrDefault(f => f.Length > 4 && f[3] == function);
			}
			return request != null;
		}, 5000), "no request");
		wire.Send(SerialAPIConstants.ACK);
		foreach (byte[] answer in answers)
		{
			wire.Send(answer);
		}
		Assert.True(task.Wait(TimeSpan.FromSeconds(30)), "no result");
		// Payload is the request without its four header bytes and its checksum: the frame 01 04
		// 00 41 05 BF gives { 05 }.
		return Tuple.Create(task.Result, request.Skip(4).Take(request.Length - 5).ToArray());
	}

	[Fact]
	public void Rediscovery_and_test_frames_are_asked_for_the_node_given()
	{
		byte[] rediscovery = Exchange(() => controller.RediscoveryNeeded(5), 0x59,
			Frame(FrameTypes.RESPONSE, 0x59, 1), Frame(FrameTypes.REQUEST, 0x59, CallbackId, 0), Frame(FrameTypes.REQUEST, 0x59, CallbackId, 0)).Item2;
		Assert.Equal(5, rediscovery[0]);

		Tuple<TransmitStatuses, byte[]> test = Exchange(() => controller.SendTestFrame(5, PowerLevels.Minus2dB), 0x17,
			Frame(FrameTypes.RESPONSE, 0x17, 1), Frame(FrameTypes.REQUEST, 0x17, CallbackId, (byte)TransmitStatuses.CompleteOk));
		Assert.Equal(TransmitStatuses.CompleteOk, test.Item1);
		Assert.Equal(new byte[] { 5, (byte)PowerLevels.Minus2dB }, test.Item2.Take(2));
	}

	[Fact]
	public void A_neighbor_update_reads_its_status_and_mask_after_the_callback_id()
	{
		byte[] neighbors = Exchange(() => controller.RequestNodeNeighborUpdateMR(5, new byte[] { 0x13 }), 0x4E,
			Frame(FrameTypes.RESPONSE, 0x4E, 1),
			Frame(FrameTypes.REQUEST, 0x4E, CallbackId, (byte)RequestNeighborUpdateStatuses.Started),
			Frame(FrameTypes.REQUEST, 0x4E, CallbackId, (byte)RequestNeighborUpdateStatuses.Done, 0x12, 0x40)).Item1;
		Assert.Equal(new byte[] { 0x12, 0x40 }, neighbors.Take(2));
		// Mask bytes past the two that the Done callback carried come back as zero.
		Assert.All(neighbors.Skip(2), b => Assert.Equal(0, b));
	}

	[Fact]
	public void A_failed_removal_after_a_removal_returns_no_node()
	{
		IDeviceInfo removed = Exchange(controller.RemoveNodeFromNetwork, 0x4B,
			Frame(FrameTypes.REQUEST, 0x4B, CallbackId, (byte)NodeStatuses.NodeSlaveDone, 5, 0),
			Frame(FrameTypes.REQUEST, 0x4B, CallbackId, (byte)NodeStatuses.NodeDone, 5, 0)).Item1;
		Assert.Equal(5, removed.Id);

		// Only callbacks are sent, no RESPONSE frame; a lone NodeAddFailed callback ends the
		// removal with no node.
		removed = Exchange(controller.RemoveNodeFromNetwork, 0x4B, Frame(FrameTypes.REQUEST, 0x4B, CallbackId, (byte)NodeStatuses.NodeAddFailed, 0, 0)).Item1;
		Assert.Null(removed);
	}

	[Fact]
	public void An_application_command_of_a_class_not_listed_is_raised_without_parameters()
	{
		DeviceAppCommandHandlerEventArgs command = null;
		ManualResetEvent raised = new ManualResetEvent(false);
		controller.ApplicationCommandHandlerEvent += args => { command = args; raised.Set(); };
		// Payload: status 0x00, source node 2, command length 2, then class 0xF1 and command 0x01.
		wire.Send(Frame(FrameTypes.REQUEST, 0x04, 0x00, 2, 2, 0xF1, 0x01));
		Assert.True(raised.WaitOne(TimeSpan.FromSeconds(10)));
		Assert.Equal(2, command.SourceNodeId);
		Assert.Null(command.Parameters);
	}
}
