/*
 * Dispatch IDs 1–4 for a format's type and GUID and for getting and setting its wave format.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechAudioFormat
    {
        DISPID_SAFType = 1,
        DISPID_SAFGuid = 2,
        DISPID_SAFGetWaveFormatEx = 3,
        DISPID_SAFSetWaveFormatEx = 4
    }
}
