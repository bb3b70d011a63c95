/*
 * Dispatch IDs 1–4 for a word's language ID, type, text and pronunciations.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechLexiconWord
    {
        DISPID_SLWLangId = 1,
        DISPID_SLWType = 2,
        DISPID_SLWWord = 3,
        DISPID_SLWPronunciations = 4
    }
}
