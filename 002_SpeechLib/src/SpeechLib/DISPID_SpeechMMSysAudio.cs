/*
 * Dispatch IDs 300–302 (0x12d and 0x12e are 301 and 302) for device ID, line ID and handle.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechMMSysAudio
    {
        DISPID_SMSADeviceId = 300,
        DISPID_SMSALineId = 0x12d,
        DISPID_SMSAMMHandle = 0x12e
    }
}
