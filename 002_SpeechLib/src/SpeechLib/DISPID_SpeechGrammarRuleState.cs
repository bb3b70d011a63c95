/*
 * Dispatch IDs 1–5 for a state's rule and its transitions, and for adding word, rule or special
 * transitions.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechGrammarRuleState
    {
        DISPID_SGRSRule = 1,
        DISPID_SGRSTransitions = 2,
        DISPID_SGRSAddWordTransition = 3,
        DISPID_SGRSAddRuleTransition = 4,
        DISPID_SGRSAddSpecialTransition = 5
    }
}
