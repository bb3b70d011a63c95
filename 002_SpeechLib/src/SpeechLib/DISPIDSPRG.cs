/*
 * Lists dispatch IDs for a grammar object's members, covering rules, commit, command loading and
 * dictation. They are numbered 1 through 19 with no gaps. FHidden only marks type-library
 * visibility, and the numeric values are what late-bound callers pass.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPIDSPRG
    {
        DISPID_SRGId = 1,
        DISPID_SRGRecoContext = 2,
        DISPID_SRGState = 3,
        DISPID_SRGRules = 4,
        DISPID_SRGReset = 5,
        DISPID_SRGCommit = 6,
        DISPID_SRGCmdLoadFromFile = 7,
        DISPID_SRGCmdLoadFromObject = 8,
        DISPID_SRGCmdLoadFromResource = 9,
        DISPID_SRGCmdLoadFromMemory = 10,
        DISPID_SRGCmdLoadFromProprietaryGrammar = 11,
        DISPID_SRGCmdSetRuleState = 12,
        DISPID_SRGCmdSetRuleIdState = 13,
        DISPID_SRGDictationLoad = 14,
        DISPID_SRGDictationUnload = 15,
        /// <summary>
        /// From here the values are written in hex: 0x10–0x13 are 16–19, continuing the sequence
        /// after 15.
        /// </summary>
        DISPID_SRGDictationSetState = 0x10,
        DISPID_SRGSetWordSequenceData = 0x11,
        DISPID_SRGSetTextSelection = 0x12,
        DISPID_SRGIsPronounceable = 0x13
    }
}
