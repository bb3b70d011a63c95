/*
 * Dispatch IDs 1–12: set and get pairs for binary, string and long values, then opening, creating,
 * deleting and enumerating keys and values. The lowercase "l" in DISPID_SDKGetlongValue is part of
 * the name, and renaming it breaks every reference to that spelling.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechDataKey
    {
        DISPID_SDKSetBinaryValue = 1,
        DISPID_SDKGetBinaryValue = 2,
        DISPID_SDKSetStringValue = 3,
        DISPID_SDKGetStringValue = 4,
        DISPID_SDKSetLongValue = 5,
        DISPID_SDKGetlongValue = 6,
        DISPID_SDKOpenKey = 7,
        DISPID_SDKCreateKey = 8,
        DISPID_SDKDeleteKey = 9,
        DISPID_SDKDeleteValue = 10,
        DISPID_SDKEnumKeys = 11,
        DISPID_SDKEnumValues = 12
    }
}
