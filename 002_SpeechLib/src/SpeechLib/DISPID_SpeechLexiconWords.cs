/*
 * Same collection layout: Count 1, default Item 0 and enumerator _NewEnum -4.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechLexiconWords
    {
        DISPID_SLWsCount = 1,
        DISPID_SLWsItem = 0,
        DISPID_SLWs_NewEnum = -4
    }
}
