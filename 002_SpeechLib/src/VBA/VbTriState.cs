/*
 * Defines tri-state values for a COM type, where vbTrue is -1 with all bits set, matching the COM
 * VARIANT_BOOL value for true.
 */
using System.Runtime.InteropServices;

namespace VBA;

[Guid("07D7F562-A08E-11D0-9706-00A0C911004E")]
public enum VbTriState
{
    vbUseDefault = -2,
    vbTrue = -1,
    vbFalse = 0,
}
