/*
 * Pairs a pending frame with its retry count for retransmission tracking.
 */
namespace Pridevex.ZWave.SerialPortFrame
{
    class TransmittedDataFrame
    {
        public int retries;
        public DataFrame frame;

        public TransmittedDataFrame(DataFrame frame)
        {
            this.frame = frame;
        }
    }
}
