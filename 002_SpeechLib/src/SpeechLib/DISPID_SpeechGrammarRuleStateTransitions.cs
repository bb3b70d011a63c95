/*
 * Item is 0, the standard default-member ID, and _NewEnum is -4, the standard enumerator ID that
 * For Each relies on.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechGrammarRuleStateTransitions
    {
        DISPID_SGRSTsCount = 1,
        DISPID_SGRSTsItem = 0,
        DISPID_SGRSTs_NewEnum = -4
    }
}
