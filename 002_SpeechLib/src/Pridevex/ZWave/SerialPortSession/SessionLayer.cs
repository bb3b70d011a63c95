/*
 * The session layer over a FrameLayer: requests with their responses and callbacks, requests that
 * wait for nothing, and the callback sequence numbers. Every frame the device sends is raised as
 * ResponseReceived, in order, on the layer's own dispatch thread, so that neither the caller
 * waiting for a response nor the frame parser is held up by a handler.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Events;
using Pridevex.ZWave.Logging;
using Pridevex.ZWave.SerialPortFrame;

namespace Pridevex.ZWave.SerialPortSession
{
	public class SessionLayer : ISessionLayer
	{
		private readonly FrameLayer mFrameLayer = new FrameLayer();
		private readonly object mRequestGate = new object();
		/// <summary>Held for a whole request, so that one waits for the answer of the one before it.</summary>
		private readonly object mRequestSerial = new object();
		private readonly BlockingCollection<ResponseReceivedEventArgs> mDispatchQueue = new BlockingCollection<ResponseReceivedEventArgs>();
		private PendingRequest mPending;
		private byte mSequenceNumber = 1;
		private bool mIsAutoIncrementSequenceNumber = true;

		private class PendingRequest
		{
			public byte Command;
			public int Frames;
			public readonly List<byte[]> Received = new List<byte[]>();
			public readonly ManualResetEvent Complete = new ManualResetEvent(false);
		}

		public event ResponseReceivedEventHandler ResponseReceived;

		/// <param name="transportLayer">The wire to the device, opened by Open.</param>
		public SessionLayer(ITransportLayer transportLayer)
		{
			Log = new BindingList<LogPacket>();
			RequestTimeout = TimeSpan.FromSeconds(5);
			mFrameLayer.Init(transportLayer, Log);
			mFrameLayer.FrameReceived += OnFrameReceived;
			Thread dispatcher = new Thread(Dispatch) { IsBackground = true, Name = "SessionLayer dispatch" };
			dispatcher.Start();
		}

		/// <summary>Every frame and handshake byte sent and received.</summary>
		public BindingList<LogPacket> Log { get; private set; }

		public TimeSpan RequestTimeout { get; set; }

		public void Open(string portName)
		{
			mFrameLayer.Open(portName);
		}

		public void Close()
		{
			mFrameLayer.Close();
		}

		public bool IsAutoIncrementSequenceNumber
		{
			get { return mIsAutoIncrementSequenceNumber; }
			set
			{
				// Leaving a blocking operation moves past the number it used.
				if (value && !mIsAutoIncrementSequenceNumber)
				{
					NextSequenceNumber();
				}
				mIsAutoIncrementSequenceNumber = value;
			}
		}

		/// <summary>The callback id for the next request: a new one on each read, the same one while auto-increment is off.</summary>
		public byte SequenceNumber
		{
			get
			{
				lock (mRequestGate)
				{
					byte sequenceNumber = mSequenceNumber;
					if (mIsAutoIncrementSequenceNumber)
					{
						NextSequenceNumber();
					}
					return sequenceNumber;
				}
			}
		}

		private void NextSequenceNumber()
		{
			mSequenceNumber = (byte)(mSequenceNumber == 0xFF ? 1 : mSequenceNumber + 1);
		}

		public byte[] ExecuteRequest(byte commandType, params byte[] parameters)
		{
			List<byte[]> frames = ExecuteRequest(commandType, 1, (int)RequestTimeout.TotalMilliseconds, parameters);
			return frames.Count > 0 ? frames[0] : null;
		}

		public List<byte[]> ExecuteRequest(byte commandType, int frames, int timeoutMs, params byte[] parameters)
		{
			lock (mRequestSerial)
			{
				PendingRequest pending = new PendingRequest { Command = commandType, Frames = frames };
				lock (mRequestGate)
				{
					mPending = pending;
					mFrameLayer.Write(mFrameLayer.CreateDataFrame(FrameTypes.REQUEST, commandType, parameters));
				}
				pending.Complete.WaitOne(timeoutMs);
				lock (mRequestGate)
				{
					if (mPending == pending)
					{
						mPending = null;
					}
					return new List<byte[]>(pending.Received);
				}
			}
		}

		public void ExecuteNonRequest(byte commandType, params byte[] parameters)
		{
			lock (mRequestGate)
			{
				mFrameLayer.Write(mFrameLayer.CreateDataFrame(FrameTypes.REQUEST, commandType, parameters));
			}
		}

		/// <summary>Runs on the parser's thread: the frame goes to the waiting request of its function, then to the dispatch queue.</summary>
		private void OnFrameReceived(FrameReceivedEventArgs args)
		{
			lock (mRequestGate)
			{
				PendingRequest pending = mPending;
				if (pending != null && pending.Command == args.CommandType)
				{
					pending.Received.Add(args.Data);
					if (pending.Received.Count >= pending.Frames)
					{
						mPending = null;
						pending.Complete.Set();
					}
				}
			}
			mDispatchQueue.Add(new ResponseReceivedEventArgs(args.CommandType, args.Data, args.FrameBuffer));
		}

		private void Dispatch()
		{
			foreach (ResponseReceivedEventArgs args in mDispatchQueue.GetConsumingEnumerable())
			{
				try
				{
					ResponseReceived?.Invoke(args);
				}
				catch (Exception e)
				{
					Tools._writeDebugDiagnosticMessage("ResponseReceived handler failed: " + e.Message, true, true);
				}
			}
		}
	}
}
