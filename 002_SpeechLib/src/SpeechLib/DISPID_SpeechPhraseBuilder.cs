/*
 * Holds a single dispatch ID, 1, for restoring a phrase from memory.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseBuilder
    {
        DISPID_SPPBRestorePhraseFromMemory = 1
    }
}
