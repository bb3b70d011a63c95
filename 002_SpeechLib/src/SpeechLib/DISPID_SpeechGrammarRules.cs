/*
 * Count and the rule operations use 1–6. Item at 0 is the default member, and _NewEnum at -4
 * supplies the enumerator.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechGrammarRules
    {
        DISPID_SGRsCount = 1,
        DISPID_SGRsDynamic = 2,
        DISPID_SGRsAdd = 3,
        DISPID_SGRsCommit = 4,
        DISPID_SGRsCommitAndSave = 5,
        DISPID_SGRsFindRule = 6,
        DISPID_SGRsItem = 0,
        DISPID_SGRs_NewEnum = -4
    }
}
