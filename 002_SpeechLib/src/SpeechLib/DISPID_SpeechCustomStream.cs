/*
 * A single dispatch ID, 100, which lies above the 1–4 range of DISPID_SpeechBaseStream.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechCustomStream
    {
        DISPID_SCSBaseStream = 100
    }
}
