/*
 * Dispatch IDs 1–9 for a property's name, ID and value, its first element and element count, its
 * engine and plain confidence, and its parent and children.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseProperty
    {
        DISPID_SPPName = 1,
        DISPID_SPPId = 2,
        DISPID_SPPValue = 3,
        DISPID_SPPFirstElement = 4,
        DISPID_SPPNumberOfElements = 5,
        DISPID_SPPEngineConfidence = 6,
        DISPID_SPPConfidence = 7,
        DISPID_SPPParent = 8,
        DISPID_SPPChildren = 9
    }
}
