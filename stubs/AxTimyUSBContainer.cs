// Stand-in for the part of an ActiveX container that Mono's AxHost lacks: it hands a control to an
// AxTimyUSB as Windows does, so that the wrapper's own code runs against it.
namespace GarleDorStubs
{
    using System;
    using System.Reflection;
    using System.Runtime.InteropServices.ComTypes;
    using System.Windows.Forms;
    using AxGARLEDOR;
    using GARLEDOR;

    public static class AxTimyUSBContainer
    {
        public static void Attach(AxTimyUSB wrapper, object control)
        {
            // GetOcx() returns this field, which only COM activation fills.
            typeof(AxHost).GetField("instance", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(wrapper, control);
            typeof(AxTimyUSB).GetMethod("AttachInterfaces", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(wrapper, null);
            // What CreateSink's ConnectionPointCookie does on Windows.
            IConnectionPoint point;
            Guid events = typeof(__TimyUSB).GUID;
            ((IConnectionPointContainer) control).FindConnectionPoint(ref events, out point);
            int cookie;
            point.Advise(new AxTimyUSBEventMulticaster(wrapper), out cookie);
        }
    }
}
