/*
 * Dispatch IDs 1–5 for a pronunciation's type, language ID, part of speech, phone IDs and symbolic
 * form.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechLexiconPronunciation
    {
        DISPID_SLPType = 1,
        DISPID_SLPLangId = 2,
        DISPID_SLPPartOfSpeech = 3,
        DISPID_SLPPhoneIds = 4,
        DISPID_SLPSymbolic = 5
    }
}
