/*
 * Defines string conversion values for a COM type that its Guid identifies; each value is a single
 * bit except vbProperCase.
 */
using System.Runtime.InteropServices;

namespace VBA;

[Guid("ED822014-6D7F-11CF-B949-00AA004455EA")]
public enum VbStrConv
{
    vbUpperCase = 0x1,
    vbLowerCase = 0x2,
    /// <summary>
    /// 0x3 is 0x1 | 0x2, the bitwise OR of vbUpperCase and vbLowerCase, so a mask cannot tell it
    /// apart from that pair.
    /// </summary>
    vbProperCase = 0x3,
    vbWide = 0x4,
    vbNarrow = 0x8,
    vbKatakana = 0x10,
    vbHiragana = 0x20,
    vbUnicode = 0x40,
    vbFromUnicode = 0x80,
}
