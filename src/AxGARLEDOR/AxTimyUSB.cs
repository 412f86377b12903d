/*
 * Hosts an ActiveX device control on a Windows Forms surface and gives it a typed .NET face.
 * AxHost creates the control from the CLSID. AttachInterfaces stores it in ocx as _TimyUSB, and
 * CreateSink then connects an event multicaster to the control's __TimyUSB connection point. Every
 * public method and property checks ocx and forwards the call unchanged, so the control alone
 * holds device, flash, log and status state. Incoming events come back through the internal
 * RaiseOn methods, which invoke the delegates kept in the private event fields that the public add
 * and remove accessors maintain.
 */
namespace AxGARLEDOR
{
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using GARLEDOR;

    /// <summary>
    /// The CLSID here must match the string passed to the base constructor; AxHost uses it to
    /// create the underlying ActiveX control.
    /// </summary>
    [DefaultEvent("ConnectionOpen"), DesignTimeVisible(true), AxHost.ClsidAttribute("{26bdc09c-638c-436b-91c0-fe45ab51d78b}")]
    public class AxTimyUSB : AxHost
    {
        /// <summary>
        /// Stays null until AttachInterfaces succeeds, so every wrapper member checks it and throws
        /// InvalidActiveXStateException rather than a NullReferenceException.
        /// </summary>
        private _TimyUSB ocx;
        /// <summary>
        /// Receives the control's COM events and forwards them to the RaiseOn methods below.
        /// </summary>
        private AxTimyUSBEventMulticaster eventMulticaster;
        /// <summary>
        /// Holds the connection-point subscription so DetachSink can disconnect it; null if
        /// CreateSink failed.
        /// </summary>
        private ConnectionPointCookie cookie;
        /// <summary>
        /// One backing delegate per public event, each null until a handler subscribes.
        /// Delegate.Combine and Delegate.Remove return new delegates, so each field is replaced
        /// whole rather than changed in place, and a raise method that has already read it keeps a
        /// stable invocation list.
        /// </summary>
        private EventHandler connectionOpen;
        private EventHandler connectionClosed;
        private __TimyUSB_ErrorEventHandler error;
        private __TimyUSB_ErrorInternalEventHandler errorInternal;
        private __TimyUSB_MessageEventHandler message;
        private EventHandler pnpConnect;
        private EventHandler pnpRemove;
        private __TimyUSB_ProgressEventHandler progress;
        private EventHandler sendComplete;
        private EventHandler updateCompleted;
        private __TimyUSB_USBInputEventHandler usbInput;
        private EventHandler usbInputRaw;

        /// <summary>
        /// Same CLSID as the class attribute, in the brace-less form AxHost expects.
        /// </summary>
        public AxTimyUSB() : base("26bdc09c-638c-436b-91c0-fe45ab51d78b")
        {
        }
        
        /// <summary>
        /// Handlers are stored in connectionClosed, which RaiseOnConnectionClosed reads. Each event
        /// below uses the same add, remove and raise pattern with its own field.
        /// </summary>
        public event EventHandler ConnectionClosed
        {
            // The accessors are synchronized on this instance, so adding and removing handlers
            // from different threads cannot lose a subscription through an unsynchronized
            // Delegate.Combine.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Combining with a null field returns value itself, and combining with a null
                // value returns the field unchanged. Example: subscribing A to an empty event
                // stores A; subscribing B then stores a two-entry list [A, B], invoked in that
                // order.
                this.connectionClosed = (EventHandler) Delegate.Combine(this.connectionClosed, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                // Remove takes out the last occurrence of value. If A was added twice, one removal
                // leaves a single A. Removing the only handler yields null, which the raise method
                // treats as no subscribers. Removing a handler that was never added leaves the
                // field as it was.
                this.connectionClosed = (EventHandler) Delegate.Remove(this.connectionClosed, value);
            }
        }

        /// <summary>
        /// The class's DefaultEvent attribute names this event, so this is the event the Windows
        /// Forms designer wires up by default for the control.
        /// </summary>
        public event EventHandler ConnectionOpen
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Backs RaiseOnConnectionOpen; the cast is valid because Combine of two
                // EventHandler delegates yields an EventHandler.
                this.connectionOpen = (EventHandler) Delegate.Combine(this.connectionOpen, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.connectionOpen = (EventHandler) Delegate.Remove(this.connectionOpen, value);
            }
        }

        /// <summary>
        /// Typed with __TimyUSB_ErrorEventHandler, so handlers receive the __TimyUSB_ErrorEvent
        /// object that RaiseOnError passes through unchanged.
        /// </summary>
        public event __TimyUSB_ErrorEventHandler Error
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.error = (__TimyUSB_ErrorEventHandler) Delegate.Combine(this.error, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.error = (__TimyUSB_ErrorEventHandler) Delegate.Remove(this.error, value);
            }
        }

        /// <summary>
        /// Kept apart from Error with its own handler type and field. Subscribing to one never
        /// delivers the other.
        /// </summary>
        public event __TimyUSB_ErrorInternalEventHandler ErrorInternal
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.errorInternal = (__TimyUSB_ErrorInternalEventHandler) Delegate.Combine(this.errorInternal, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.errorInternal = (__TimyUSB_ErrorInternalEventHandler) Delegate.Remove(this.errorInternal, value);
            }
        }

        /// <summary>
        /// Handlers receive the __TimyUSB_MessageEvent given to RaiseOnMessage, with no conversion
        /// in this class.
        /// </summary>
        public event __TimyUSB_MessageEventHandler Message
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.message = (__TimyUSB_MessageEventHandler) Delegate.Combine(this.message, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.message = (__TimyUSB_MessageEventHandler) Delegate.Remove(this.message, value);
            }
        }

        /// <summary>
        /// PnPConnect and PnPRemove carry plain EventArgs, so a handler learns only that the
        /// notification happened.
        /// </summary>
        public event EventHandler PnPConnect
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.pnpConnect = (EventHandler) Delegate.Combine(this.pnpConnect, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.pnpConnect = (EventHandler) Delegate.Remove(this.pnpConnect, value);
            }
        }

        public event EventHandler PnPRemove
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.pnpRemove = (EventHandler) Delegate.Combine(this.pnpRemove, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.pnpRemove = (EventHandler) Delegate.Remove(this.pnpRemove, value);
            }
        }

        /// <summary>
        /// The delegate here is independent of ProgressEventSwitchOn and ProgressEventSwitchOff.
        /// Those calls go to the control, while subscribing here only changes the progress field.
        /// </summary>
        public event __TimyUSB_ProgressEventHandler Progress
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.progress = (__TimyUSB_ProgressEventHandler) Delegate.Combine(this.progress, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.progress = (__TimyUSB_ProgressEventHandler) Delegate.Remove(this.progress, value);
            }
        }

        /// <summary>
        /// SendComplete is a separate notification from the int that SendCommand returns.
        /// </summary>
        public event EventHandler SendComplete
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.sendComplete = (EventHandler) Delegate.Combine(this.sendComplete, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.sendComplete = (EventHandler) Delegate.Remove(this.sendComplete, value);
            }
        }

        public event EventHandler UpdateCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.updateCompleted = (EventHandler) Delegate.Combine(this.updateCompleted, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.updateCompleted = (EventHandler) Delegate.Remove(this.updateCompleted, value);
            }
        }

        /// <summary>
        /// USBInput delivers a typed __TimyUSB_USBInputEvent. USBInputRaw below carries only
        /// EventArgs, so RawChunk is the member that exposes raw data.
        /// </summary>
        public event __TimyUSB_USBInputEventHandler USBInput
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.usbInput = (__TimyUSB_USBInputEventHandler) Delegate.Combine(this.usbInput, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.usbInput = (__TimyUSB_USBInputEventHandler) Delegate.Remove(this.usbInput, value);
            }
        }

        public event EventHandler USBInputRaw
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.usbInputRaw = (EventHandler) Delegate.Combine(this.usbInputRaw, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.usbInputRaw = (EventHandler) Delegate.Remove(this.usbInputRaw, value);
            }
        }

        /// <summary>
        /// Each wrapper method checks ocx first and then returns the control's answer untouched.
        /// The exception names the member and uses MethodInvoke, which tells a caller which call
        /// ran before the control was attached.
        /// </summary>
        public virtual int BulkWriteBufferSize()
        {
            // ocx is null before AttachInterfaces runs and also after a failed cast in it, so both
            // cases end here rather than in the COM call.
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(BulkWriteBufferSize), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.BulkWriteBufferSize();
        }

        /// <summary>
        /// Called by AxHost once the control exists. A failed cast is swallowed, leaving ocx null,
        /// so later calls throw InvalidActiveXStateException instead of the cast failure.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                // GetOcx returns the live control object. The cast to _TimyUSB selects the
                // interface through which every forwarding call below is made.
                this.ocx = (_TimyUSB) this.GetOcx();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// The connection state queries are separate COM calls. The wrapper caches nothing, so the
        /// string and the two booleans are not read together as one snapshot.
        /// </summary>
        public virtual string ConnectionStateAsString()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ConnectionStateAsString), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ConnectionStateAsString();
        }

        public virtual bool ConnectionStateDeviceIsConnected()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ConnectionStateDeviceIsConnected), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ConnectionStateDeviceIsConnected();
        }

        /// <summary>
        /// Read directly from the control rather than by negating ConnectionStateDeviceIsConnected,
        /// so the two answers come from separate calls.
        /// </summary>
        public virtual bool ConnectionStateDeviceIsNotConnected()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ConnectionStateDeviceIsNotConnected), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ConnectionStateDeviceIsNotConnected();
        }

        /// <summary>
        /// The short status comes from the control unchanged. No event fields or sink state are
        /// touched here, so subscriptions survive a close.
        /// </summary>
        public virtual short CloseConnection()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CloseConnection), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CloseConnection();
        }

        /// <summary>
        /// Runs after AttachInterfaces. If ocx is null or the control lacks the __TimyUSB source
        /// interface, the exception is swallowed and no events are ever raised.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                // The multicaster is handed this instance, which gives it access to the internal
                // RaiseOn methods.
                this.eventMulticaster = new AxTimyUSBEventMulticaster(this);
                // Subscribes the multicaster to the control's event interface; the cookie must be
                // kept so the subscription can be released.
                this.cookie = new ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(__TimyUSB));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Disconnect failures, including a null cookie after a failed CreateSink, are ignored so
        /// control teardown continues.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                // Releases the connection-point subscription held since CreateSink. The event
                // fields are left as they are, so handlers stay registered on this wrapper.
                this.cookie.Disconnect();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// The flash state string and the FlashStateIs predicates below each query the control on
        /// their own, and none of them is derived here from another.
        /// </summary>
        public virtual string FlashStateAsString()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(FlashStateAsString), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.FlashStateAsString();
        }

        public virtual bool FlashStateIsBad()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(FlashStateIsBad), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.FlashStateIsBad();
        }

        public virtual bool FlashStateIsBlank()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(FlashStateIsBlank), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.FlashStateIsBlank();
        }

        public virtual bool FlashStateIsFilling()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(FlashStateIsFilling), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.FlashStateIsFilling();
        }

        public virtual bool FlashStateIsPreparing()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(FlashStateIsPreparing), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.FlashStateIsPreparing();
        }

        public virtual bool FlashStateIsUndefined()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(FlashStateIsUndefined), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.FlashStateIsUndefined();
        }

        public virtual bool FlashStateIsUpdated()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(FlashStateIsUpdated), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.FlashStateIsUpdated();
        }

        /// <summary>
        /// The control's return code is passed back unchanged; UpdateCompleted and Progress are the
        /// events the control offers for tracking the update.
        /// </summary>
        public virtual int FlashUpdate(string pn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(FlashUpdate), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // pn reaches the control as given, and the wrapper checks neither its contents nor
            // whether it is null.
            return this.ocx.FlashUpdate(pn);
        }

        /// <summary>
        /// The four DriverInfo members return strings produced by the control and pass no
        /// arguments. Callers get whatever text the control formats.
        /// </summary>
        public virtual string DriverInfoAPIVersionAsString()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DriverInfoAPIVersionAsString), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DriverInfoAPIVersionAsString();
        }

        public virtual string DriverInfoDriverBuildNumberAsString()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DriverInfoDriverBuildNumberAsString), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DriverInfoDriverBuildNumberAsString();
        }

        public virtual string DriverInfoDriverVersionAsString()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DriverInfoDriverVersionAsString), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DriverInfoDriverVersionAsString();
        }

        public virtual string DriverInfoFlagsAsString()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DriverInfoFlagsAsString), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DriverInfoFlagsAsString();
        }

        /// <summary>
        /// Init returns nothing, and the wrapper adds no check beyond ocx being present.
        /// </summary>
        public virtual void Init()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(Init), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Init();
        }

        /// <summary>
        /// LogIsOn, LogSwitchOff and LogSwitchOn all act on the control. This class stores no
        /// logging flag of its own.
        /// </summary>
        public virtual bool LogIsOn()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LogIsOn), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.LogIsOn();
        }

        public virtual void LogSwitchOff()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LogSwitchOff), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LogSwitchOff();
        }

        public virtual void LogSwitchOn()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LogSwitchOn), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LogSwitchOn();
        }

        /// <summary>
        /// The count comes from the control, and no counter is kept or reset on this side.
        /// </summary>
        public virtual int NumWriteErrors()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(NumWriteErrors), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.NumWriteErrors();
        }

        /// <summary>
        /// The device number is passed to the control unchecked; NumDevices gives the count of
        /// devices available.
        /// </summary>
        public virtual short OpenConnection(int deviceNbr)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(OpenConnection), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // A deviceNbr that is negative or beyond range is forwarded as is, and the short
            // result is the control's own value.
            return this.ocx.OpenConnection(deviceNbr);
        }

        /// <summary>
        /// ProgressEventIsOn and the two switches below are control calls. They neither read nor
        /// change the progress delegate field in this class.
        /// </summary>
        public virtual bool ProgressEventIsOn()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ProgressEventIsOn), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ProgressEventIsOn();
        }

        public virtual void ProgressEventSwitchOff()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ProgressEventSwitchOff), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ProgressEventSwitchOff();
        }

        public virtual void ProgressEventSwitchOn()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ProgressEventSwitchOn), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ProgressEventSwitchOn();
        }

        /// <summary>
        /// The command string reaches the control as given; the int result is the control's own
        /// status value, and SendComplete is raised separately.
        /// </summary>
        public virtual int SendCommand(string command)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(SendCommand), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // command is forwarded untouched, including an empty string.
            return this.ocx.SendCommand(command);
        }

        /// <summary>
        /// USBStatusLast and USBStatusLastAsString are separate calls. A status change between them
        /// can make the number and the text disagree.
        /// </summary>
        public virtual int USBStatusLast()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(USBStatusLast), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.USBStatusLast();
        }

        public virtual string USBStatusLastAsString()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(USBStatusLastAsString), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.USBStatusLastAsString();
        }

        public virtual CVersion Version()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(Version), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The CVersion object is returned exactly as the control produces it, with no copy or
            // conversion here.
            return this.ocx.Version();
        }
        
        /// <summary>
        /// The DispId must match the control's dispatch member. Hidden from designer serialization
        /// because the value exists only at run time.
        /// </summary>
        [DispId(0x68000001)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int NumDevices
        {
            // Property getters report PropertyGet as the invoke kind, unlike the methods, which
            // report MethodInvoke.
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException(nameof(NumDevices), AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Read on every access, so a device count seen earlier may no longer match by the
                // time OpenConnection is called.
                return this.ocx.NumDevices;
            }
        }

        /// <summary>
        /// Read-only here; USBInputRaw is the event raised alongside incoming raw data.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(0x68000000)]
        public virtual string RawChunk
        {
            get
            {
                if (this.ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException(nameof(RawChunk), AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The string comes straight from the control on each read. Nothing here buffers or
                // clears earlier chunks.
                return this.ocx.RawChunk;
            }
        }

        /// <summary>
        /// The raise methods read the delegate field once, without the event lock, so a handler
        /// removed on another thread can still run once.
        /// </summary>
        internal void RaiseOnConnectionOpen(object sender, EventArgs e)
        {
            // Copying the field first means the null check and the call use the same delegate.
            // Reading the field twice could find a non-null value at the check and null at the
            // call if another thread removed the last handler in between.
            EventHandler handler = this.connectionOpen;
            if (handler != null)
            {
                // Handlers run in subscription order on the thread that calls this method. If one
                // throws, later handlers in the list do not run and the exception propagates to
                // the caller.
                handler(sender, e);
            }
        }

        internal void RaiseOnConnectionClosed(object sender, EventArgs e)
        {
            // Same copy-then-check pattern; with no subscribers the notification is dropped
            // silently.
            EventHandler handler = this.connectionClosed;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnError(object sender, __TimyUSB_ErrorEvent e)
        {
            // The event object is handed to subscribers exactly as received, with no copy or
            // validation.
            __TimyUSB_ErrorEventHandler handler = this.error;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnErrorInternal(object sender, __TimyUSB_ErrorInternalEvent e)
        {
            // Uses the errorInternal field only, so Error subscribers are not called here.
            __TimyUSB_ErrorInternalEventHandler handler = this.errorInternal;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnMessage(object sender, __TimyUSB_MessageEvent e)
        {
            // The single local read keeps a concurrent unsubscribe from nulling the delegate
            // between check and call.
            __TimyUSB_MessageEventHandler handler = this.message;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnPnPConnect(object sender, EventArgs e)
        {
            // sender and e are passed through as the caller supplied them. This method does not
            // substitute itself as sender.
            EventHandler handler = this.pnpConnect;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnPnPRemove(object sender, EventArgs e)
        {
            // With no PnPRemove handlers the field is null and the notification is ignored.
            EventHandler handler = this.pnpRemove;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnProgress(object sender, __TimyUSB_ProgressEvent e)
        {
            // Called regardless of the control's progress switch state. Whether progress
            // notifications arrive at all is decided before this point.
            __TimyUSB_ProgressEventHandler handler = this.progress;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnSendComplete(object sender, EventArgs e)
        {
            // Invokes only the sendComplete field, which is independent of any SendCommand return
            // value.
            EventHandler handler = this.sendComplete;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnUpdateCompleted(object sender, EventArgs e)
        {
            // Invokes only the updateCompleted field. FlashUpdate never calls this method
            // directly.
            EventHandler handler = this.updateCompleted;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnUSBInput(object sender, __TimyUSB_USBInputEvent e)
        {
            // The typed event object reaches subscribers unchanged, and nothing here stores it on
            // the wrapper.
            __TimyUSB_USBInputEventHandler handler = this.usbInput;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        internal void RaiseOnUSBInputRaw(object sender, EventArgs e)
        {
            // Carries no data of its own, so handlers that want the content must read RawChunk
            // themselves.
            EventHandler handler = this.usbInputRaw;
            if (handler != null)
            {
                handler(sender, e);
            }
        }
    }
}
