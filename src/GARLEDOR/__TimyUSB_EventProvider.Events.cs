/*
 * Wires each event of the __TimyUSB_Event interface to the provider's lock-guarded add_ and
 * remove_ methods. A += advises one new sink helper on the control's connection point, and a -=
 * unadvises the first helper whose delegate equals the one given. The events are implemented
 * explicitly, so they are reachable only through a __TimyUSB_Event reference.
 */
namespace GARLEDOR {
    /// <summary>
    /// The events of __TimyUSB_Event, each served by the add_ and remove_ methods of the main
    /// part of this class, in __TimyUSB_EventProvider.cs.
    /// </summary>
    internal sealed partial class __TimyUSB_EventProvider {
        /// <summary>
        /// No delegate field backs these events; each handler is kept only on the helper that its
        /// add_ method creates.
        /// </summary>
        event __TimyUSB_ConnectionOpenEventHandler __TimyUSB_Event.ConnectionOpen {
            add { add_ConnectionOpen(value); }
            remove { remove_ConnectionOpen(value); }
        }
        event __TimyUSB_ConnectionClosedEventHandler __TimyUSB_Event.ConnectionClosed {
            add { add_ConnectionClosed(value); }
            remove { remove_ConnectionClosed(value); }
        }
        /// <summary>
        /// Error handlers take ref parameters, but removal still matches by delegate equality
        /// alone, as in remove_Error.
        /// </summary>
        event __TimyUSB_ErrorEventHandler __TimyUSB_Event.Error {
            add { add_Error(value); }
            remove { remove_Error(value); }
        }
        event __TimyUSB_ErrorInternalEventHandler __TimyUSB_Event.ErrorInternal {
            add { add_ErrorInternal(value); }
            remove { remove_ErrorInternal(value); }
        }
        event __TimyUSB_MessageEventHandler __TimyUSB_Event.Message {
            add { add_Message(value); }
            remove { remove_Message(value); }
        }
        event __TimyUSB_PnPConnectEventHandler __TimyUSB_Event.PnPConnect {
            add { add_PnPConnect(value); }
            remove { remove_PnPConnect(value); }
        }
        event __TimyUSB_PnPRemoveEventHandler __TimyUSB_Event.PnPRemove {
            add { add_PnPRemove(value); }
            remove { remove_PnPRemove(value); }
        }
        /// <summary>
        /// Adding the same Progress handler twice creates two helpers and two connections, so it
        /// must also be removed twice.
        /// </summary>
        event __TimyUSB_ProgressEventHandler __TimyUSB_Event.Progress {
            add { add_Progress(value); }
            remove { remove_Progress(value); }
        }
        event __TimyUSB_SendCompleteEventHandler __TimyUSB_Event.SendComplete {
            add { add_SendComplete(value); }
            remove { remove_SendComplete(value); }
        }
        event __TimyUSB_UpdateCompletedEventHandler __TimyUSB_Event.UpdateCompleted {
            add { add_UpdateCompleted(value); }
            remove { remove_UpdateCompleted(value); }
        }
        event __TimyUSB_USBInputEventHandler __TimyUSB_Event.USBInput {
            add { add_USBInput(value); }
            remove { remove_USBInput(value); }
        }
        /// <summary>
        /// Removing the last handler of any kind releases the shared connection point, and the next
        /// add looks it up again.
        /// </summary>
        event __TimyUSB_USBInputRawEventHandler __TimyUSB_Event.USBInputRaw {
            add { add_USBInputRaw(value); }
            remove { remove_USBInputRaw(value); }
        }
    }
}
