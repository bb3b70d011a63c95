/*
 * Dispatch IDs 1–3 for the language ID and for converting phones to IDs and back.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhoneConverter
    {
        DISPID_SPCLangId = 1,
        DISPID_SPCPhoneToId = 2,
        DISPID_SPCIdToPhone = 3
    }
}
