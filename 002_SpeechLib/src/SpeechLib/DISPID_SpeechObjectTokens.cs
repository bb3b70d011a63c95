/*
 * Same collection layout: Count 1, default Item 0 and enumerator _NewEnum -4.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechObjectTokens
    {
        DISPID_SOTsCount = 1,
        DISPID_SOTsItem = 0,
        DISPID_SOTs_NewEnum = -4
    }
}
