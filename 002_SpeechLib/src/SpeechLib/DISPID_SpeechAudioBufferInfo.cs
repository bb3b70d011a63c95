/*
 * Dispatch IDs 1–3 for minimum notification, buffer size and event bias.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechAudioBufferInfo
    {
        DISPID_SABIMinNotification = 1,
        DISPID_SABIBufferSize = 2,
        DISPID_SABIEventBias = 3
    }
}
