/*
 * Dispatch IDs 1–4 for format, read, write and seek, while the other stream enums here start at
 * 100.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechBaseStream
    {
        DISPID_SBSFormat = 1,
        DISPID_SBSRead = 2,
        DISPID_SBSWrite = 3,
        DISPID_SBSSeek = 4
    }
}
