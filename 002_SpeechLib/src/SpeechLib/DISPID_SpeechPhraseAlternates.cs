/*
 * Same collection layout: Count 1, default Item 0 and enumerator _NewEnum -4.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseAlternates
    {
        DISPID_SPAsCount = 1,
        DISPID_SPAsItem = 0,
        DISPID_SPAs_NewEnum = -4
    }
}
