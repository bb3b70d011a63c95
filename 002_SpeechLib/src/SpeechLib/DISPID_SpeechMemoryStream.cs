/*
 * Dispatch IDs 100 and 101 (0x65) for setting and getting the stream's data.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechMemoryStream
    {
        DISPID_SMSSetData = 100,
        DISPID_SMSGetData = 0x65
    }
}
