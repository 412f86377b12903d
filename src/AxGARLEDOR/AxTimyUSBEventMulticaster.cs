/*
 * Forwards each callback of the __TimyUSB event interface to the AxTimyUSB it was built with,
 * raising the matching event with that parent as sender. Callbacks without arguments pass a new
 * EventArgs. Callbacks with ref parameters wrap the incoming values in an event object, raise it,
 * then copy that object's fields back into the ref parameters, so handlers can change the values
 * returned to the caller.
 */
using System;
using System.Windows.Forms;
using GARLEDOR;
using System.Runtime.InteropServices;


namespace AxGARLEDOR
{
    /// <summary>
    /// With ClassInterfaceType.None, COM sees only the implemented __TimyUSB interface and no
    /// generated class interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxTimyUSBEventMulticaster : __TimyUSB
    {
        /// <summary>
        /// Set once in the constructor; every callback raises its event through this object.
        /// </summary>
        private AxTimyUSB parent;

        public AxTimyUSBEventMulticaster(AxTimyUSB parent)
        {
            this.parent = parent;
        }

        public virtual void ConnectionOpen()
        {
            parent.RaiseOnConnectionOpen(parent, new EventArgs());
        }

        public virtual void ConnectionClosed()
        {
            parent.RaiseOnConnectionClosed(parent, new EventArgs());
        }

        public virtual void Error(ref int code, ref string text)
        {
            __TimyUSB_ErrorEvent e = new __TimyUSB_ErrorEvent(code, text);
            parent.RaiseOnError(parent, e);
            // The copy-back happens after all handlers have run, so the last handler's values win.
            code = e.code;
            text = e.text;
        }

        public virtual void ErrorInternal(ref int code, ref string text)
        {
            __TimyUSB_ErrorInternalEvent e = new __TimyUSB_ErrorInternalEvent(code, text);
            parent.RaiseOnErrorInternal(parent, e);
            code = e.code;
            text = e.text;
        }

        public virtual void Message(ref string text)
        {
            __TimyUSB_MessageEvent e = new __TimyUSB_MessageEvent(text);
            parent.RaiseOnMessage(parent, e);
            text = e.text;
        }

        public virtual void PnPConnect()
        {
            parent.RaiseOnPnPConnect(parent, new EventArgs());
        }

        public virtual void PnPRemove()
        {
            parent.RaiseOnPnPRemove(parent, new EventArgs());
        }

        public virtual void Progress(ref int numBytes, ref int maxNumBytes)
        {
            __TimyUSB_ProgressEvent e = new __TimyUSB_ProgressEvent(numBytes, maxNumBytes);
            parent.RaiseOnProgress(parent, e);
            // For example, if the callback arrives with 512 of 2048 bytes and a handler sets
            // numBytes to 1024, the caller receives 1024.
            numBytes = e.numBytes;
            maxNumBytes = e.maxNumBytes;
        }

        public virtual void SendComplete()
        {
            parent.RaiseOnSendComplete(parent, new EventArgs());
        }

        public virtual void UpdateCompleted()
        {
            parent.RaiseOnUpdateCompleted(parent, new EventArgs());
        }

        public virtual void USBInput(ref string data)
        {
            __TimyUSB_USBInputEvent e = new __TimyUSB_USBInputEvent(data);
            parent.RaiseOnUSBInput(parent, e);
            data = e.data;
        }

        public virtual void USBInputRaw()
        {
            // Unlike USBInput, this raw callback carries no data, so handlers get only the sender.
            parent.RaiseOnUSBInputRaw(parent, new EventArgs());
        }
    }
}
