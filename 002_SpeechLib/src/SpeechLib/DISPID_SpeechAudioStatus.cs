/*
 * Dispatch IDs 1–5 for free buffer space, non-blocking IO, state, and seek and device positions.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechAudioStatus
    {
        DISPID_SASFreeBufferSpace = 1,
        DISPID_SASNonBlockingIO = 2,
        DISPID_SASState = 3,
        DISPID_SASCurrentSeekPosition = 4,
        DISPID_SASCurrentDevicePosition = 5
    }
}
