/*
 * Dispatch IDs 1–8 for a transition's type, text, rule and weight, its property name, ID and
 * value, and its next state.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechGrammarRuleStateTransition
    {
        DISPID_SGRSTType = 1,
        DISPID_SGRSTText = 2,
        DISPID_SGRSTRule = 3,
        DISPID_SGRSTWeight = 4,
        DISPID_SGRSTPropertyName = 5,
        DISPID_SGRSTPropertyId = 6,
        DISPID_SGRSTPropertyValue = 7,
        DISPID_SGRSTNextState = 8
    }
}
