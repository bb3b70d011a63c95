/*
 * Same collection layout: Count 1, default Item 0 and enumerator _NewEnum -4.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseElements
    {
        DISPID_SPEsCount = 1,
        DISPID_SPEsItem = 0,
        DISPID_SPEs_NewEnum = -4
    }
}
