/*
 * Same collection layout as the others: Count 1, default Item 0 and enumerator _NewEnum -4.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechLexiconProns
    {
        DISPID_SLPsCount = 1,
        DISPID_SLPsItem = 0,
        DISPID_SLPs_NewEnum = -4
    }
}
