/*
 * Sits between the serial transport and the upper layers. Outgoing frames are logged, pushed on a
 * retransmission stack and written. Incoming bytes run one at a time through a state machine that
 * rebuilds frames, checks their checksum and answers with ACK or NAK. An ACK pops the most recent
 * pending frame, while a NAK, a timer expiry or a valid incoming frame resends the top frame and
 * counts a retry, dropping it after three. Init must run before Open, Write or Close, and every
 * frame and handshake byte is added to the shared log list.
 */
using System;
using System.Collections.Generic;
using source = Pridevex.ZWave.SerialPortFrame;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Events;
using System.Threading;
using System.ComponentModel;
using Pridevex.ZWave.Logging;
using System.Collections;
using Pridevex.Framework;

namespace Pridevex.ZWave.SerialPortFrame
{
    // The FrameLayer handles all the HOST commands to the Controller.
    // The different receive frames are also handled in here, and given to the upper layer afterwards.
    internal class FrameLayer : IFrameLayer
    {
        /// <summary>
        /// Used as the one-shot due time of the retransmission timer, in milliseconds; it is
        /// re-armed after every write and every retransmission pass while frames are pending.
        /// </summary>
        private const int ACK_WAIT_TIME = 2000; // Time to wait for ACK before retransmission
        /// <summary>
        /// Retries are counted only on passes made with isretry set, so a frame is written at most
        /// four times: once by Write and then three resends.
        /// </summary>
        private const int MAX_RETRANSMISSION = 3; // Number of tries before a frame is removed from the queue
        /// <summary>
        /// Range check for the received length byte, which counts type, command, payload and
        /// checksum; a length of 3 means an empty payload.
        /// </summary>
        private const byte MAX_FRAME_SIZE = 88; // Max length of frame
        private const byte MIN_FRAME_SIZE = 3; // Min length of frame (RES|REQ + CMD + RET_CODE)


        #region Public Eventhandlers

        /// <summary>
        /// Raised from inside the parser after the ACK has already been written back, carrying the
        /// payload, command and full frame.
        /// </summary>
        public event FrameReceivedEventHandler FrameReceived = null;
        /// <summary>
        /// Raised for every ACK byte after the top pending frame has been popped; the arguments
        /// carry only the ACK byte and a zero command.
        /// </summary>
        public event FrameReceivedEventHandler AcknowledgeReceived = null;
        /// <summary>
        /// Raised by Write(byte[]), which retransmissions also go through, when the transport
        /// throws; handshake bytes write to the transport directly and do not report here.
        /// </summary>
        public event ExceptionReceivedEventHandler ExceptionReceived = null;

        #endregion

        #region Public Methods
        // Initializes the Frame layer.
        public void Init(ITransportLayer transportLayer, BindingList<LogPacket> logDataSource)
        {
            mTransportLayer = transportLayer;
            mLogDataSource = logDataSource;

            // Making the stacks threadsafe
            mRetransmissionStack = Stack.Synchronized(mRetransmissionStack);

            // Init timer for rechecking stack.
            TimerCallback tcb = new TimerCallback(ReTransmissionTimeOutCallbackHandler);
            // The synchronized stack wrapper must be in place before any frame is pushed. The
            // timer is created disabled and is armed only by Write or a retransmission pass, so
            // nothing is resent before the first frame goes out.
            mRetransmissionTimeoutTimer = new System.Threading.Timer(tcb, this, Timeout.Infinite, Timeout.Infinite);
        }

        // Callback for the retransmission timer
        private void ReTransmissionTimeOutCallbackHandler(object handler)
        {
            // Runs on a thread pool thread when ACK_WAIT_TIME passes without an ACK, which is why
            // the stack steps elsewhere are locked.
            CheckRetransmission(true);
        }

        // Closes the Frame layer
        public void Close()
        {
            // Unsubscribing first stops further bytes from reaching the parser; the pending stack
            // is kept until the next Open clears it.
            mTransportLayer.DataReceived -= new DataReceivedEventHandler(mTransportLayer_DataReceived);
            mTransportLayer.Close();
            mRetransmissionTimeoutTimer.Change(Timeout.Infinite, Timeout.Infinite);
        }

        // Writes raw bytes to to the transport layer.
        public int Write(byte[] data)
        {
            // Returns -1 when the transport throws; the exception goes to ExceptionReceived if a
            // handler is attached and is otherwise dropped.
            int retval = -1;
            try
            {
                retval = mTransportLayer.Write(data);
            }
            catch (Exception e)
            {
                if (ExceptionReceived != null)
                {
                    ExceptionReceived(new ExceptionReceivedEventArgs(data, e));
                }
            }
            return retval;
        }

        // Create a dataframe that can then be send to the Z-Wave device.
        public IDataFrame CreateDataFrame(FrameTypes frameType, byte commandType, params byte[] parameters)
        {
            DataFrame retVal = new DataFrame((byte)(parameters == null ? 0 : parameters.Length));
            retVal.Command = commandType;
            retVal.Type = frameType;
            // A null parameters array leaves the payload untouched.
            if (parameters != null)
            {
                retVal.AddPayload(parameters);
            }
            return retVal;
        }

        /// <summary>
        /// Holds pending outgoing frames, last in first out. An ACK pops, and a retransmission
        /// resends, the most recently written frame still pending.
        /// </summary>
        private Stack mRetransmissionStack = new Stack();

        // Sends a DataFrame to the Z-Wave device
        public int Write(IDataFrame frame)
        {
            // Only DataFrame instances are accepted, since any other IDataFrame fails at this
            // cast. The frame is pushed before writing so that an ACK arriving during the write
            // finds it.
            AddLogPacket((DataFrame)frame, true, null);

            TransmittedDataFrame td = new TransmittedDataFrame((DataFrame)frame);
            mRetransmissionStack.Push(td);

            int retVal = this.Write(((DataFrame)frame).GetFrameBuffer());
            // Each write restarts the one-shot timer, so a burst of writes also postpones the
            // retry of earlier frames.
            mRetransmissionTimeoutTimer.Change(ACK_WAIT_TIME, Timeout.Infinite);
            return retVal;
        }

        private void AddLogPacket(IDataFrame frame, bool isPut, string comment)
        {
            // Logs the payload, the direction, whether the frame is a request, the time and the
            // command byte, naming CommandTypes as the enum for reading the command.
            mLogDataSource.Add(new LogPacket(frame.GetPayload(), isPut, frame.Type == FrameTypes.REQUEST, Tools.CurrentDateTime, frame.Command, typeof(CommandTypes)));
        }


        // Opens the Frame layer (and underlying layers)
        public void Open(string portName)
        {
            // Pending frames from a previous session are discarded and the timer is stopped, so
            // nothing stale is resent on the new port.
            mTransportLayer.Open(portName);
            mTransportLayer.DataReceived += new DataReceivedEventHandler(mTransportLayer_DataReceived);
            mRetransmissionStack.Clear();
            mRetransmissionTimeoutTimer.Change(Timeout.Infinite, Timeout.Infinite);
        }
        #endregion

        #region Private methods

        // Handling the data that has been received from the serial port.
        private void mTransportLayer_DataReceived(DataReceivedEventArgs e)
        {
            // Parser state lives in fields, so a frame split across several receive events is
            // still assembled byte by byte.
            foreach (byte buffer in e.Data)
            {
                this.ParseRawData(buffer);
            }
        }
        #endregion

        #region Parser
        /// <summary>
        /// Current step of the receive state machine; any unrecognised state falls back to SOF
        /// hunting on the next byte.
        /// </summary>
        private FrameReceiveState mParserState;
        private DataFrame mCurrentDataFrame;
        #endregion

        #region Members

        private System.Threading.Timer mRetransmissionTimeoutTimer;
        private ITransportLayer mTransportLayer;
        private BindingList<LogPacket> mLogDataSource;

        #endregion Members


        /// <summary>
        /// While true, CheckRetransmission does nothing, not even re-arm the timer. Pending frames
        /// then wait until the flag is cleared and a NAK, a valid frame or a timer started by Write
        /// triggers a pass.
        /// </summary>
        public bool RetransmissionQueueLocked
        {
            set { mRetransmissionQueueLocked = value; }
            get { return mRetransmissionQueueLocked; }
        }
        bool mRetransmissionQueueLocked = false;

        // Implementing the parser - has to be verified on the Controller side aswell.
        private bool ParseRawData(byte buffer)
        {
            switch (mParserState)
            {
                // Between frames only single handshake bytes matter; any byte other than SOF, ACK,
                // NAK or CAN is ignored.
                case FrameReceiveState.FRS_SOF_HUNT:
                    {
                        if (SerialAPIConstants.SOF == buffer) // SOF, we're ready to begin listening
                        {
                            mParserState = FrameReceiveState.FRS_LENGTH;
                        }
                        else if (SerialAPIConstants.ACK == buffer)
                        {
                            mLogDataSource.Add(new LogPacket(new byte[] { buffer }, false, false, Tools.CurrentDateTime, buffer, typeof(HeaderTypes)));

                            // Locks the same object as CheckRetransmission, so the timer thread
                            // cannot resend or pop the frame while it is being acknowledged.
                            lock (this)
                            {
                                if (mRetransmissionStack.Count > 0)
                                {
                                    mRetransmissionStack.Pop();
                                }
                            }
                            if (AcknowledgeReceived != null)
                            {
                                AcknowledgeReceived(new FrameReceivedEventArgs(new byte[] { SerialAPIConstants.ACK }, false, 0, new byte[] { 0 }));
                            }
                        }
                        else if (SerialAPIConstants.NAK == buffer)
                        {
                            mLogDataSource.Add(new LogPacket(new byte[] { buffer }, false, false, Tools.CurrentDateTime, buffer, typeof(HeaderTypes)));

                            // A NAK resends the top frame at once and counts it as a retry.
                            CheckRetransmission(true);
                        }
                        else if (SerialAPIConstants.CAN == buffer)
                        {
                            // CAN is only logged; the pending frame stays for the timer to resend.
                            mLogDataSource.Add(new LogPacket(new byte[] { buffer }, false, false, Tools.CurrentDateTime, buffer, typeof(HeaderTypes)));
                        }
                    }
                    break;

                case FrameReceiveState.FRS_LENGTH:
                    {
                        // Example: a length byte of 5 gives a 2-byte payload buffer. A length byte
                        // of 2 or 89 sends the parser back to SOF hunting without a NAK.
                        if ((buffer < MIN_FRAME_SIZE) ||
                           (buffer > MAX_FRAME_SIZE))
                        {
                            mParserState = FrameReceiveState.FRS_SOF_HUNT;
                        }
                        else
                        {
                            mCurrentDataFrame = new DataFrame((byte)(buffer - MIN_FRAME_SIZE));
                            mParserState = FrameReceiveState.FRS_TYPE;
                        }
                    }
                    break;

                case FrameReceiveState.FRS_TYPE:
                    {
                        mCurrentDataFrame.Type = (FrameTypes)buffer;
                        // Any other type byte abandons the frame without a reply.
                        if ((mCurrentDataFrame.Type == FrameTypes.REQUEST) ||
                            (mCurrentDataFrame.Type == FrameTypes.RESPONSE))
                        {
                            mParserState = FrameReceiveState.FRS_COMMAND;
                        }
                        else
                        {
                            mParserState = FrameReceiveState.FRS_SOF_HUNT; // Invalid packet
                        }
                    }
                    break;

                case FrameReceiveState.FRS_COMMAND:
                    {
                        mCurrentDataFrame.Command = buffer;
                        // A length byte of exactly 3 means no payload, so the next byte is already
                        // the checksum.
                        if (mCurrentDataFrame.IsPayloadFull() == true)
                        {
                            mParserState = FrameReceiveState.FRS_CHECKSUM;
                        }
                        else
                        {
                            mParserState = FrameReceiveState.FRS_DATA;
                        }
                    }
                    break;

                case FrameReceiveState.FRS_DATA:
                    {
                        // A refused byte drops the frame without a NAK. Once the buffer holds the
                        // length announced by the length byte, the checksum byte is expected next.
                        if (mCurrentDataFrame.AddPayload(buffer) == false)
                        {
                            mParserState = FrameReceiveState.FRS_SOF_HUNT;
                        }
                        else if (mCurrentDataFrame.IsPayloadFull() == true)
                        {
                            mParserState = FrameReceiveState.FRS_CHECKSUM;
                        }
                    }
                    break;

                case FrameReceiveState.FRS_CHECKSUM:
                    {
                        // The checksum is recomputed over the received length, type, command and
                        // payload bytes and compared with this byte.
                        if (mCurrentDataFrame.IsChecksumValid(buffer) == true)
                        {
                            AddLogPacket(mCurrentDataFrame, false, null);

                            // The ACK goes out before the frame is handed on. A retransmission
                            // pass then resends any frame still pending and counts a retry.
                            TransmitACK();

                            CheckRetransmission(true);

                            if (FrameReceived != null)
                            {
                                FrameReceived(new FrameReceivedEventArgs(mCurrentDataFrame.GetPayloadBuffer(), false, mCurrentDataFrame.Command, mCurrentDataFrame.GetFrameBuffer()));
                            }
                        }
                        else
                        {
                            TransmitNAK();
                        }
                        // Reached on both outcomes, so a bad frame never leaves the parser stuck
                        // mid-frame.
                        mParserState = FrameReceiveState.FRS_SOF_HUNT; // We've reached the end - look for next SOF
                    }
                    break;

                case FrameReceiveState.FRS_RX_TIMEOUT:
                default:
                    {
                        mParserState = FrameReceiveState.FRS_SOF_HUNT;
                    }
                    break;
            }
            return true;
        }

        // Handling sending an ACK to the Z-Wave device
        private void TransmitACK()
        {
            // Handshake bytes are written straight to the transport, bypassing the pending stack,
            // the timer and the exception handling of Write.
            mLogDataSource.Add(new LogPacket(new byte[] { SerialAPIConstants.ACK }, true, false, Tools.CurrentDateTime, SerialAPIConstants.ACK, typeof(HeaderTypes)));

            mTransportLayer.Write(new byte[] { SerialAPIConstants.ACK });
        }

        // Handling sending a NAK to the Z-Wave device
        private void TransmitNAK()
        {
            mLogDataSource.Add(new LogPacket(new byte[] { SerialAPIConstants.NAK }, true, false, Tools.CurrentDateTime, SerialAPIConstants.NAK, typeof(HeaderTypes)));

            mTransportLayer.Write(new byte[] { SerialAPIConstants.NAK });
        }

        // The retransmission stack is checked - if there are any entries and time have run out,
        // the item is resend if the number of retries are low enough.
        private bool CheckRetransmission(bool isretry)
        {
            if (!RetransmissionQueueLocked)
            {
                try
                {
                    // Guards the peek, the resend and the pop together against the ACK path
                    // popping the same frame.
                    lock (this)
                    {
                        if (mRetransmissionStack.Count > 0)
                        {
                            TransmittedDataFrame frame = (TransmittedDataFrame)mRetransmissionStack.Peek();

                            AddLogPacket(frame.frame, true, "retransmition");

                            this.Write(frame.frame.GetFrameBuffer());

                            // With isretry false the frame is resent without counting a retry;
                            // every caller shown passes true.
                            if (isretry)
                            {
                                // Example: retries goes 1, 2, 3 on successive passes, and the
                                // third resend is followed by the pop, so that frame is given up
                                // without waiting for its ACK.
                                if (++frame.retries >= MAX_RETRANSMISSION)
                                {
                                    mRetransmissionStack.Pop();
                                }
                            }
                        }
                        // The timer keeps running only while something is pending, giving the
                        // remaining top frame another ACK_WAIT_TIME.
                        if (mRetransmissionStack.Count > 0)
                        {
                            mRetransmissionTimeoutTimer.Change(ACK_WAIT_TIME, Timeout.Infinite);
                        }
                        else
                        {
                            mRetransmissionTimeoutTimer.Change(Timeout.Infinite, Timeout.Infinite);
                        }

                    }
                }
                catch
                {
                    throw;
                }
            }

            return true;
        }
    }
}
