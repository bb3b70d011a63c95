/*
 * Checks FrameLayer on its own over a WireTransport: the bytes a written frame takes, how an
 * incoming frame is checked, acknowledged and raised, how NAKs drive resends, and, over a wire
 * whose writes throw, that failed writes are reported through ExceptionReceived.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Pridevex.ZWave;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Events;
using Pridevex.ZWave.Logging;
using Pridevex.ZWave.SerialPortFrame;
using Xunit;
using ZWaveWire;

public class FrameTests
{
	readonly WireTransport wire = new WireTransport();
	readonly FrameLayer frames = new FrameLayer();
	readonly List<FrameReceivedEventArgs> received = new List<FrameReceivedEventArgs>();

	public FrameTests()
	{
		frames.Init(wire, new BindingList<LogPacket>());
		frames.Open("wire");
		frames.FrameReceived += args => received.Add(args);
	}

	[Fact]
	public void A_frame_goes_out_with_its_payload_and_checksum()
	{
		frames.Write(frames.CreateDataFrame(FrameTypes.REQUEST, 0x41, 0x05));
		// Checksum is 0xFF XORed with each byte from the length to the last payload byte:
		// FF^04^00^41^05 = BF.
		Assert.Equal(new byte[] { 0x01, 0x04, 0x00, 0x41, 0x05, 0xBF }, wire.Written.Single());
	}

	[Fact]
	public void A_received_frame_is_rebuilt_and_acknowledged_and_a_bad_checksum_answered_with_NAK()
	{
		// FF^04^01^15^FF = 10, so this frame passes and is answered with ACK.
		wire.Send(0x01, 0x04, 0x01, 0x15, 0xFF, 0x10);
		Assert.Equal(new byte[] { SerialAPIConstants.ACK }, wire.Written.Last());
		FrameReceivedEventArgs frame = received.Single();
		Assert.Equal(0x15, frame.CommandType);
		Assert.Equal(new byte[] { 0xFF }, frame.Data);
		Assert.Equal(new byte[] { 0x01, 0x04, 0x01, 0x15, 0xFF, 0x10 }, frame.FrameBuffer);

		// Same frame with checksum 00: answered with NAK and not raised.
		wire.Send(0x01, 0x04, 0x01, 0x15, 0xFF, 0x00);
		Assert.Equal(new byte[] { SerialAPIConstants.NAK }, wire.Written.Last());
		Assert.Single(received);
	}

	[Fact]
	public void A_frame_is_resent_on_NAK_and_given_up_after_three_resends()
	{
		frames.Write(frames.CreateDataFrame(FrameTypes.REQUEST, 0x15));
		for (int nak = 0; nak < 4; nak++)
		{
			wire.Send(SerialAPIConstants.NAK);
		}
		// The first write and three resends; the fourth NAK brings no further write.
		Assert.Equal(4, wire.Written.Count);
		Assert.All(wire.Written, w => Assert.Equal(new byte[] { 0x01, 0x03, 0x00, 0x15, 0xE9 }, w));
	}

	/// <summary>A wire whose port is gone: every write throws.</summary>
	class UnpluggedWire : ITransportLayer
	{
		public event DataReceivedEventHandler DataReceived;

		public void Open(string portName)
		{
		}

		public void Close()
		{
		}

		public int Write(byte[] data)
		{
			throw new System.IO.IOException("The port was removed.");
		}

		public void Send(params byte[] data)
		{
			// Feeds bytes to the frame layer as if the device had sent them.
			DataReceived?.Invoke(new DataReceivedEventArgs(data));
		}
	}

	[Fact]
	public void A_resend_that_the_port_refuses_is_reported_not_thrown()
	{
		UnpluggedWire unplugged = new UnpluggedWire();
		FrameLayer layer = new FrameLayer();
		layer.Init(unplugged, new BindingList<LogPacket>());
		layer.Open("wire");
		List<ExceptionReceivedEventArgs> reported = new List<ExceptionReceivedEventArgs>();
		layer.ExceptionReceived += args => reported.Add(args);
		layer.Write(layer.CreateDataFrame(FrameTypes.REQUEST, 0x15));
		unplugged.Send(SerialAPIConstants.NAK);
		// Two refused writes, the first and the resend after the NAK, each reported as an
		// IOException rather than thrown from Write or Send.
		Assert.Equal(2, reported.Count);
		Assert.All(reported, r => Assert.IsType<System.IO.IOException>(r.Exception));
		layer.Close();
	}
}
