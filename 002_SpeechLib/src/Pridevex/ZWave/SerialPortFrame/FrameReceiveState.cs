/*
 * Lists seven receive states stored in one byte, numbered 0 to 6 in declaration order.
 */
namespace Pridevex.ZWave.SerialPortFrame;

public enum FrameReceiveState : byte
{
    FRS_SOF_HUNT = 0,
    FRS_LENGTH = 1,
    FRS_TYPE = 2,
    FRS_COMMAND = 3,
    FRS_DATA = 4,
    FRS_CHECKSUM = 5,
    FRS_RX_TIMEOUT = 6,
}
