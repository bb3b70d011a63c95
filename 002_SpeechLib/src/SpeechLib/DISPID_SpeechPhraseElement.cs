/*
 * Dispatch IDs 1–13 for a phrase element. Audio time and stream offsets and sizes take 1–4, and
 * retained stream offset and size take 5–6. Display text, lexical form, pronunciation and display
 * attributes take 7–10, and required, actual and engine confidence take 11–13.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseElement
    {
        DISPID_SPEAudioTimeOffset = 1,
        DISPID_SPEAudioSizeTime = 2,
        DISPID_SPEAudioStreamOffset = 3,
        DISPID_SPEAudioSizeBytes = 4,
        DISPID_SPERetainedStreamOffset = 5,
        DISPID_SPERetainedSizeBytes = 6,
        DISPID_SPEDisplayText = 7,
        DISPID_SPELexicalForm = 8,
        DISPID_SPEPronunciation = 9,
        DISPID_SPEDisplayAttributes = 10,
        DISPID_SPERequiredConfidence = 11,
        DISPID_SPEActualConfidence = 12,
        DISPID_SPEEngineConfidence = 13
    }
}
