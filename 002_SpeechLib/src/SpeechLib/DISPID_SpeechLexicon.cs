/*
 * Dispatch IDs 1–8 for generation ID and word listing, adding and removing pronunciations by text
 * or phone IDs, reading pronunciations and generation changes.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechLexicon
    {
        DISPID_SLGenerationId = 1,
        DISPID_SLGetWords = 2,
        DISPID_SLAddPronunciation = 3,
        DISPID_SLAddPronunciationByPhoneIds = 4,
        DISPID_SLRemovePronunciation = 5,
        DISPID_SLRemovePronunciationByPhoneIds = 6,
        DISPID_SLGetPronunciations = 7,
        DISPID_SLGetGenerationChange = 8
    }
}
