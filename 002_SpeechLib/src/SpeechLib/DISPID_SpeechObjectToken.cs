/*
 * Dispatch IDs 1–13 for a token's ID, data key and category, plus description and attribute
 * lookups, instance creation and removal. Storage file names, UI support and attribute matching
 * complete the list, and each value must stay as listed.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechObjectToken
    {
        DISPID_SOTId = 1,
        DISPID_SOTDataKey = 2,
        DISPID_SOTCategory = 3,
        DISPID_SOTGetDescription = 4,
        DISPID_SOTSetId = 5,
        DISPID_SOTGetAttribute = 6,
        DISPID_SOTCreateInstance = 7,
        DISPID_SOTRemove = 8,
        DISPID_SOTGetStorageFileName = 9,
        DISPID_SOTRemoveStorageFileName = 10,
        DISPID_SOTIsUISupported = 11,
        DISPID_SOTDisplayUI = 12,
        DISPID_SOTMatchesAttributes = 13
    }
}
