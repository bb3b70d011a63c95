/*
 * Dispatch IDs 1–5 for an alternate's result, starting element, element count, phrase info and
 * commit.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseAlternate
    {
        DISPID_SPARecoResult = 1,
        DISPID_SPAStartElementInResult = 2,
        DISPID_SPANumberOfElementsInResult = 3,
        DISPID_SPAPhraseInfo = 4,
        DISPID_SPACommit = 5
    }
}
