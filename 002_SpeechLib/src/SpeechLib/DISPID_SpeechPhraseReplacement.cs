/*
 * Dispatch IDs 1–4 for a replacement's display attributes, text, first element and element count.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseReplacement
    {
        DISPID_SPRDisplayAttributes = 1,
        DISPID_SPRText = 2,
        DISPID_SPRFirstElement = 3,
        DISPID_SPRNumberOfElements = 4
    }
}
