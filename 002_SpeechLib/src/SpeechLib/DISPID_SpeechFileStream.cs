/*
 * Dispatch IDs 100 and 101 (0x65) for opening and closing a file stream.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechFileStream
    {
        DISPID_SFSOpen = 100,
        DISPID_SFSClose = 0x65
    }
}
