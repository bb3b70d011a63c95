/*
 * Dispatch IDs 1–16 for phrase information. Language, grammar, timing and audio sizes take 1–7,
 * and rule, properties, elements and replacements take 8–11. Engine ID and private data take
 * 12–13, and saving, text and display attributes take 14–16, where the last is written 0x10, which
 * is 16.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPID_SpeechPhraseInfo
    {
        DISPID_SPILanguageId = 1,
        DISPID_SPIGrammarId = 2,
        DISPID_SPIStartTime = 3,
        DISPID_SPIAudioStreamPosition = 4,
        DISPID_SPIAudioSizeBytes = 5,
        DISPID_SPIRetainedSizeBytes = 6,
        DISPID_SPIAudioSizeTime = 7,
        DISPID_SPIRule = 8,
        DISPID_SPIProperties = 9,
        DISPID_SPIElements = 10,
        DISPID_SPIReplacements = 11,
        DISPID_SPIEngineId = 12,
        DISPID_SPIEnginePrivateData = 13,
        DISPID_SPISaveToMemory = 14,
        DISPID_SPIGetText = 15,
        DISPID_SPIGetDisplayAttributes = 0x10
    }
}
