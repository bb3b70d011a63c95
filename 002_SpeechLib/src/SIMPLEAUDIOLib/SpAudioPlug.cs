using System.Runtime.InteropServices;

/*
 * The coclass interface of the audio plug, a COM server.
 */
namespace SIMPLEAUDIOLib
{
    [ComImport, Guid("1CE52E86-6B75-4749-BBAC-3D23626DA469"), CoClass(typeof(SpAudioPlugClass))]
    public interface SpAudioPlug : ISpAudioPlug
    {
    }
}
