using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

/*
 * The script control's _Event interface and sink helper, and the coclass interfaces that the
 * declarations use. These describe a COM server; the event provider bridges its events to .NET
 * handlers.
 */
namespace MSScriptControl
{
    [ComEventInterface(typeof(DScriptControlSource), typeof(DScriptControlSource_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface DScriptControlSource_Event
    {
        event DScriptControlSource_ErrorEventHandler Error;
        event DScriptControlSource_TimeoutEventHandler Timeout;
    }

    /// <summary>
    /// Sink object handed to the control's connection point, one per added handler; only the
    /// delegate of the event it was added for is set.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class DScriptControlSource_SinkHelper : DScriptControlSource
    {
        public DScriptControlSource_ErrorEventHandler m_ErrorDelegate;
        public DScriptControlSource_TimeoutEventHandler m_TimeoutDelegate;
        public int m_dwCookie;

        public void Error()
        {
            if (this.m_ErrorDelegate != null)
            {
                this.m_ErrorDelegate();
            }
        }

        public void Timeout()
        {
            if (this.m_TimeoutDelegate != null)
            {
                this.m_TimeoutDelegate();
            }
        }

        internal DScriptControlSource_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ErrorDelegate = null;
            this.m_TimeoutDelegate = null;
        }
    }

    [ComImport, Guid("70841C78-067D-11D0-95D8-00A02463AB28"), CoClass(typeof(ErrorClass))]
    public interface Error : IScriptError { }

    [ComImport, Guid("70841C70-067D-11D0-95D8-00A02463AB28")]
    public interface Module : IScriptModule { }

    internal sealed partial class DScriptControlSource_EventProvider
    {
        event DScriptControlSource_ErrorEventHandler DScriptControlSource_Event.Error { add { add_Error(value); } remove { remove_Error(value); } }
        event DScriptControlSource_TimeoutEventHandler DScriptControlSource_Event.Timeout { add { add_Timeout(value); } remove { remove_Timeout(value); } }

        /// <summary>
        /// Cleanup, reached through Dispose or the finalizer: every sink still advised is unadvised and
        /// the connection point released.
        /// </summary>
        ~DScriptControlSource_EventProvider()
        {
            try
            {
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                foreach (DScriptControlSource_SinkHelper sinkHelper in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                }
                Marshal.ReleaseComObject(m_ConnectionPoint);
            }
            catch (Exception)
            {
            }
        }
    }
}
