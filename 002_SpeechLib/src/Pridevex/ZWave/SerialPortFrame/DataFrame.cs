/*
 * Holds one serial API frame in its wire layout (SOF, length, type, command, payload and checksum)
 * next to a separate copy of the payload. The parser creates it with the payload length taken from
 * the received length byte and fills it byte by byte; senders set type and command and add
 * payload. The checksum byte is refreshed after each payload addition and again whenever the frame
 * buffer is read.
 */
using System;

using source = Pridevex.ZWave.Enums;
using Pridevex.ZWave.Enums;

namespace Pridevex.ZWave.SerialPortFrame
{
	class DataFrame : IDataFrame
	{
        static byte nbrDataframes = 0;

        /// <summary>
        /// Example: dataLength 2 gives a 7-byte frame with length byte 5 and the checksum at index
        /// 6; type and command stay zero until set.
        /// </summary>
        internal DataFrame(byte dataLength)
        {
            mIsEmpty = false;

            nbrDataframes += 1;

            mPayloadBuffer = new byte[dataLength];

            mFrameBuffer= new byte[dataLength + 5]; // SOF + LENGTH + TYPE + CMD + CHECKSUM = 5
            mFrameBuffer[0] = SerialAPIConstants.SOF;
            mFrameBuffer[FRAME_INDEX_LENGTH] = (byte)(dataLength + 3); // Type + command + checksum is added to the length
            mFrameBuffer[FRAME_INDEX_PAYLOAD + dataLength] = calculateChecksum();
        }

        internal DataFrame() : this (0)
        {
        }

        /// <summary>
        /// XORs 0xff with every byte from the length byte up to, but not including, the checksum.
        /// For length 3, type 0x00 and command 0x10 that gives 0xff ^ 0x03 ^ 0x10 = 0xEC.
        /// </summary>
        private byte calculateChecksum()
        {
            byte checksum = 0xff;
            for (int index = FRAME_INDEX_LENGTH; index < mFrameBuffer.Length - 1; ++index)
            {
                checksum = (byte)(checksum ^ mFrameBuffer[index]);
            }
            return checksum;
        }


        #region IDataFrame Members

        /// <summary>
        /// The Type and Command setters do not touch the checksum, so it is recomputed here; the
        /// clone keeps callers from changing the stored frame.
        /// </summary>
        public byte[] GetFrameBuffer()
        {
            mFrameBuffer[mFrameBuffer.Length - 1] = calculateChecksum();
            return (byte[])mFrameBuffer.Clone();
        }

        byte[] mFrameBuffer;

        public byte[] GetPayloadBuffer()
        {
            return (byte[])mPayloadBuffer.Clone();
        }

        byte[] mPayloadBuffer;

        private int mTransmitRetryCountDown = RETRANSMIT_COUNT;

        private const byte FRAME_INDEX_LENGTH = 1;
        private const byte FRAME_INDEX_TYPE = 2;
        private const byte FRAME_INDEX_COMMAND = 3;
        private const byte FRAME_INDEX_PAYLOAD = FRAME_INDEX_COMMAND + 1;

        private const int RETRANSMIT_COUNT = 3;

        private bool mIsEmpty;
        int mCurrentPayloadIndex;

        public int RetransmitCountDown
        {
            get
            {
                return mTransmitRetryCountDown;
            }
            set
            {
                mTransmitRetryCountDown = value;
            }
        }

        /// <summary>
        /// Determine if data frame has all its data
        /// </summary>
        /// <returns></returns>
        public bool IsPayloadFull()
        {
            // The payload buffer is sized once at construction, so full means exactly as many
            // bytes as the length byte announced.
            return (mCurrentPayloadIndex >= mPayloadBuffer.Length);
        }

        /// <summary>
        /// Adds payload to this object.
        /// </summary>
        /// <param name="payload"></param>
        /// <returns>True when payload was added</returns>
        public bool AddPayload(params byte[] payload)
        {
            // An empty array stores nothing and only marks the frame empty, which makes
            // GetPayload return an empty array; it still reports success.
            if (payload.Length == 0)
            {
                mIsEmpty = true;
                return true;
            }
          
            // A payload that would run past the buffer is refused whole, leaving both buffers
            // unchanged.
            if (mCurrentPayloadIndex + payload.Length > mPayloadBuffer.Length) return false;

                Array.Copy(payload, 0, mPayloadBuffer, mCurrentPayloadIndex, payload.Length);
                // Payload bytes are copied into both buffers at the same offset, so
                // GetPayloadBuffer and GetFrameBuffer stay consistent.
                Array.Copy(payload, 0, mFrameBuffer, FRAME_INDEX_PAYLOAD + mCurrentPayloadIndex, payload.Length);

                mCurrentPayloadIndex += payload.Length;

                // Recalculate checksum
                mFrameBuffer[mFrameBuffer.Length - 1] = calculateChecksum();
          
            return true;
        }

        /// <summary>
        /// Checks the checksum against local calculated checksum.
        /// </summary>
        /// <param name="checkSum">checkSum value to check against local calculated checksum.</param>
        /// <returns>True if checksum match</returns>
        public bool IsChecksumValid(byte checkSum)
        {
            // Valid only once the length, type, command and all payload bytes are in place, since
            // the checksum is computed from the frame buffer as it stands.
            return (checkSum == calculateChecksum());
        }

        #endregion

        #region IDataFrame Members
        /// <summary>
        /// Get the payload
        /// </summary>
        /// <returns>Byte array of Payload, or empty array</returns>
        ///
        public byte[] GetPayload()
        {
            // Unlike GetPayloadBuffer, this honours the empty mark.
            if (mIsEmpty)
            {
                return new byte[] { };
            }

            return (byte[])mPayloadBuffer.Clone();
        }

        #endregion

        #region IDataFrame Members

        /// <summary>
        /// Command and Type read and write the frame buffer directly, so the frame buffer is their
        /// only storage.
        /// </summary>
        public byte Command
        {
            set { mFrameBuffer[FRAME_INDEX_COMMAND] = value; }
            get { return mFrameBuffer[FRAME_INDEX_COMMAND]; }
         
        }

        public FrameTypes Type
        {
            set { mFrameBuffer[FRAME_INDEX_TYPE] = (byte)value; }
            get { return (FrameTypes)mFrameBuffer[FRAME_INDEX_TYPE]; }
        }

        #endregion
    }
}
