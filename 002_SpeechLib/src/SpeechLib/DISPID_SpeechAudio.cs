/*
 * Audio object dispatch IDs run 200–206, partly written in hex: 0xc9 is 201 and 0xce is 206.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechAudio
    {
        DISPID_SAStatus = 200,
        DISPID_SABufferInfo = 0xc9,
        DISPID_SADefaultFormat = 0xca,
        DISPID_SAVolume = 0xcb,
        DISPID_SABufferNotifySize = 0xcc,
        DISPID_SAEventHandle = 0xcd,
        DISPID_SASetState = 0xce
    }
}
