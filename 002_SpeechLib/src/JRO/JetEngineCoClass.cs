using System.Runtime.InteropServices;

/*
 * The coclass interface of the replication engine, a COM server.
 */
namespace JRO
{
    [ComImport, Guid("9F63D980-FF25-11D1-BB6F-00C04FAE22DA"), CoClass(typeof(JetEngineClass))]
    public interface JetEngine : IJetEngine
    {
    }
}
