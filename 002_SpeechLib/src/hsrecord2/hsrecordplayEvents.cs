using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

/*
 * The record/play component's coclass interface, its _Event interface and handler delegate. These
 * describe a COM server; the event provider bridges its event to .NET handlers.
 */
namespace hsrecord2
{
    [ComVisible(false)]
    public delegate void __hsrecordplay_ErrorDetectedEventHandler(ref string msg);

    [ComEventInterface(typeof(__hsrecordplay), typeof(__hsrecordplay_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface __hsrecordplay_Event
    {
        event __hsrecordplay_ErrorDetectedEventHandler ErrorDetected;
    }

    [ComImport, Guid("C9B8687D-F497-4520-98A0-ED20C8634473"), CoClass(typeof(hsrecordplayClass))]
    public interface hsrecordplay : _hsrecordplay, __hsrecordplay_Event
    {
    }

    internal sealed partial class __hsrecordplay_EventProvider
    {
        event __hsrecordplay_ErrorDetectedEventHandler __hsrecordplay_Event.ErrorDetected { add { add_ErrorDetected(value); } remove { remove_ErrorDetected(value); } }
    }
}
