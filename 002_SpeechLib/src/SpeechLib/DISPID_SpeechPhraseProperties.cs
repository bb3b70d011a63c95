/*
 * Same collection layout: Count 1, default Item 0 and enumerator _NewEnum -4.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseProperties
    {
        DISPID_SPPsCount = 1,
        DISPID_SPPsItem = 0,
        DISPID_SPPs_NewEnum = -4
    }
}
