namespace FILESYSTEMLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// .NET view of the component's event interface: for a COM object the runtime reads
    /// ComEventInterface and hands subscriptions to the event provider it names.
    /// </summary>
    [ComEventInterface(typeof(_DPageManagerEvents), typeof(_DPageManagerEvents_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface _DPageManagerEvents_Event
    {
        event _DPageManagerEvents_RequestPasswordEventHandler RequestPassword;
    }

    internal sealed partial class _DPageManagerEvents_EventProvider
    {
        event _DPageManagerEvents_RequestPasswordEventHandler _DPageManagerEvents_Event.RequestPassword
        {
            add { this.add_RequestPassword(value); }
            remove { this.remove_RequestPassword(value); }
        }
    }
}
