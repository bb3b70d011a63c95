/*
 * Dispatch IDs 1–5 for a category's ID, its default, setting the ID, its data key and token
 * enumeration.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechObjectTokenCategory
    {
        DISPID_SOTCId = 1,
        DISPID_SOTCDefault = 2,
        DISPID_SOTCSetId = 3,
        DISPID_SOTCGetDataKey = 4,
        DISPID_SOTCEnumerateTokens = 5
    }
}
