/*
 * Dispatch IDs 1–7 for a rule's attributes, initial state, name and ID, and for clearing it and
 * adding resources and states.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechGrammarRule
    {
        DISPID_SGRAttributes = 1,
        DISPID_SGRInitialState = 2,
        DISPID_SGRName = 3,
        DISPID_SGRId = 4,
        DISPID_SGRClear = 5,
        DISPID_SGRAddResource = 6,
        DISPID_SGRAddState = 7
    }
}
