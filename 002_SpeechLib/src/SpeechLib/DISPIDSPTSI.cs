/*
 * Dispatch IDs 1–4 for the active and selection offset and length properties, and each value must
 * stay fixed.
 */
using System.Runtime.InteropServices;

namespace SpeechLib
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum DISPIDSPTSI
    {
        DISPIDSPTSI_ActiveOffset = 1,
        DISPIDSPTSI_ActiveLength = 2,
        DISPIDSPTSI_SelectionOffset = 3,
        DISPIDSPTSI_SelectionLength = 4
    }
}
