/*
 * Declares the COM interop surface for an ActiveX control: a creatable class, its dual method
 * interface, a version object interface, an outgoing dispatch interface for events and the managed
 * delegates those events use. Every member is extern with InternalCall, so none has a managed
 * body, and the runtime turns each call into a COM call on the underlying object, either through
 * the interface vtable or by DispId. Calls go from the caller into TimyUSBClass, which implements
 * _TimyUSB. Notifications go the other way, from the control calling __TimyUSB methods out to
 * handlers on the __TimyUSB_Event events. The class, _TimyUSB and __TimyUSB must stay in step: the
 * same DispId for the same member, and interface members kept in their declared order.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GARLEDOR
{
    /// <summary>
    /// Because the class is ComImport, constructing it with new makes the runtime create the COM
    /// object registered under this class Guid, wrapped in a runtime callable wrapper.
    /// ComSourceInterfaces takes a list of outgoing interface names, each ended by a null character
    /// and the whole list by a second one, so this string names only __TimyUSB. Renaming or moving
    /// that interface means updating the string to match.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FControl)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("26BDC09C-638C-436B-91C0-FE45AB51D78B")]
    [ComSourceInterfaces("GARLEDOR.__TimyUSB\0\0")]
    public class TimyUSBClass : _TimyUSB, TimyUSB, __TimyUSB_Event
    {
        /// <summary>
        /// The DispId on each class member repeats the one on the matching _TimyUSB member.
        /// Late-bound callers reach members by this number, so changing it on one side alone sends
        /// their calls to a different member.
        /// </summary>
        [DispId(0x68000000)]
        public virtual extern string RawChunk
        {
            // The getter returns a BSTR, which the marshaller copies into a managed string and
            // then frees. A null BSTR comes back as null, so callers should expect null as well as
            // an empty string.
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        [DispId(0x68000001)]
        public virtual extern int NumDevices
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// Adding a method to the class means adding it to _TimyUSB as well, with the same DispId
        /// and in the same relative position, because the class only forwards through that
        /// interface.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int BulkWriteBufferSize();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ConnectionStateAsString();
        /// <summary>
        /// ConnectionStateDeviceIsConnected and ConnectionStateDeviceIsNotConnected are separate
        /// COM calls, each reading state at its own moment. Nothing here makes one the negation of
        /// the other, so test the one you mean rather than negating the other.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        public virtual extern bool ConnectionStateDeviceIsConnected();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        public virtual extern bool ConnectionStateDeviceIsNotConnected();
        /// <summary>
        /// Besides its short result, a failed HRESULT from the call is thrown as an exception,
        /// usually COMException, because the method is not PreserveSig. Callers should handle both
        /// the return value and the exception.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern short CloseConnection();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string FlashStateAsString();
        /// <summary>
        /// Each FlashStateIs method is its own round trip. When several are tested in a row and the
        /// state changes between calls, their answers can disagree.
        /// </summary>
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool FlashStateIsBad();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809367)]
        public virtual extern bool FlashStateIsBlank();
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool FlashStateIsFilling();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809369)]
        public virtual extern bool FlashStateIsPreparing();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809370)]
        public virtual extern bool FlashStateIsUndefined();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        public virtual extern bool FlashStateIsUpdated();
        /// <summary>
        /// pn is copied into a new BSTR for the length of the call and freed afterwards, and a null
        /// string crosses as a null BSTR. The int result is passed back as the control gives it and
        /// is not interpreted here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809373)]
        public virtual extern int FlashUpdate([In][MarshalAs(UnmanagedType.BStr)] string pn);
        [DispId(1610809375)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string DriverInfoAPIVersionAsString();
        [DispId(1610809376)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string DriverInfoDriverBuildNumberAsString();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809377)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string DriverInfoDriverVersionAsString();
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string DriverInfoFlagsAsString();
        [DispId(1610809379)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init();
        [DispId(1610809381)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool LogIsOn();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809382)]
        public virtual extern void LogSwitchOff();
        [DispId(1610809383)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LogSwitchOn();
        [DispId(1610809385)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int NumWriteErrors();
        /// <summary>
        /// deviceNbr is a plain 32-bit value passed by copy. Nothing on the managed side checks it
        /// against NumDevices, so an out-of-range number reaches the control unchanged.
        /// </summary>
        [DispId(1610809386)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern short OpenConnection([In] int deviceNbr);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809388)]
        public virtual extern bool ProgressEventIsOn();
        [DispId(1610809389)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ProgressEventSwitchOff();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809390)]
        public virtual extern void ProgressEventSwitchOn();
        /// <summary>
        /// As with FlashUpdate, command crosses as a length-prefixed BSTR. Embedded null characters
        /// are therefore copied along instead of ending the string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809394)]
        public virtual extern int SendCommand([In][MarshalAs(UnmanagedType.BStr)] string command);
        [DispId(1610809396)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int USBStatusLast();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809397)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string USBStatusLastAsString();
        /// <summary>
        /// Returns a runtime callable wrapper over a separate COM object, which holds its reference
        /// until the wrapper is collected. Marshal.ReleaseComObject releases it sooner.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809398)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CVersion Version();
        /// <summary>
        /// The events are extern as well and implement __TimyUSB_Event. Handlers must be added
        /// before the notifications they need are raised, since nothing here queues earlier ones.
        /// </summary>
        public virtual extern event __TimyUSB_ConnectionOpenEventHandler ConnectionOpen;
        public virtual extern event __TimyUSB_ConnectionClosedEventHandler ConnectionClosed;
        public virtual extern event __TimyUSB_ErrorEventHandler Error;
        public virtual extern event __TimyUSB_ErrorInternalEventHandler ErrorInternal;
        public virtual extern event __TimyUSB_MessageEventHandler Message;
        public virtual extern event __TimyUSB_PnPConnectEventHandler PnPConnect;
        public virtual extern event __TimyUSB_PnPRemoveEventHandler PnPRemove;
        public virtual extern event __TimyUSB_ProgressEventHandler Progress;
        public virtual extern event __TimyUSB_SendCompleteEventHandler SendComplete;
        public virtual extern event __TimyUSB_UpdateCompletedEventHandler UpdateCompleted;
        public virtual extern event __TimyUSB_USBInputEventHandler USBInput;
        public virtual extern event __TimyUSB_USBInputRawEventHandler USBInputRaw;
    }
    /// <summary>
    /// Only AsString is exposed. FDual lets it be reached either through the vtable or through
    /// IDispatch by its DispId.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("2562B36B-5A5A-40C5-873D-7FC4BC1292DC")]
    public interface _CVersion
    {
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string AsString();
    }
    /// <summary>
    /// Because this interface is dual and ComImport, the runtime calls its members through vtable
    /// slots in declaration order, after the IDispatch slots. Moving, inserting or removing a
    /// member shifts every later slot, and calls then land on the wrong native method.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("4B3985C7-C3AF-48F2-A560-6F71F97C3E11")]
    public interface _TimyUSB
    {
        /// <summary>
        /// The properties come before the methods here, and this order is part of the vtable
        /// layout. Each DispId must match the one on the class member of the same name.
        /// </summary>
        [DispId(0x68000000)]
        string RawChunk
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        [DispId(0x68000001)]
        int NumDevices
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int BulkWriteBufferSize();
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ConnectionStateAsString();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        bool ConnectionStateDeviceIsConnected();
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool ConnectionStateDeviceIsNotConnected();
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        short CloseConnection();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FlashStateAsString();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        bool FlashStateIsBad();
        [DispId(1610809367)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool FlashStateIsBlank();
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool FlashStateIsFilling();
        [DispId(1610809369)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool FlashStateIsPreparing();
        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool FlashStateIsUndefined();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        bool FlashStateIsUpdated();
        /// <summary>
        /// pn is marked In only, so the string is copied to the control and nothing the control
        /// writes to it comes back.
        /// </summary>
        [DispId(1610809373)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int FlashUpdate([In][MarshalAs(UnmanagedType.BStr)] string pn);
        [DispId(1610809375)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DriverInfoAPIVersionAsString();
        [DispId(1610809376)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DriverInfoDriverBuildNumberAsString();
        [DispId(1610809377)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DriverInfoDriverVersionAsString();
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DriverInfoFlagsAsString();
        [DispId(1610809379)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809381)]
        bool LogIsOn();
        [DispId(1610809382)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LogSwitchOff();
        [DispId(1610809383)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LogSwitchOn();
        [DispId(1610809385)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int NumWriteErrors();
        /// <summary>
        /// The short result is separate from the HRESULT, which the runtime turns into an exception
        /// on failure.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809386)]
        short OpenConnection([In] int deviceNbr);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809388)]
        bool ProgressEventIsOn();
        [DispId(1610809389)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ProgressEventSwitchOff();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809390)]
        void ProgressEventSwitchOn();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809394)]
        int SendCommand([In][MarshalAs(UnmanagedType.BStr)] string command);
        [DispId(1610809396)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int USBStatusLast();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809397)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string USBStatusLastAsString();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809398)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CVersion Version();
    }
    /// <summary>
    /// Coclass interface of the version object, as returned by _TimyUSB.Version.
    /// </summary>
    [ComImport, Guid("2562B36B-5A5A-40C5-873D-7FC4BC1292DC"), CoClass(typeof(CVersionClass))]
    public interface CVersion : _CVersion
    {
    }
    /// <summary>
    /// Coclass interface of the control: its methods and its events.
    /// </summary>
    [ComImport, Guid("4B3985C7-C3AF-48F2-A560-6F71F97C3E11"), CoClass(typeof(TimyUSBClass))]
    public interface TimyUSB : _TimyUSB, __TimyUSB_Event
    {
    }
    /// <summary>
    /// Managed events of the __TimyUSB source interface; the runtime serves them through a
    /// __TimyUSB_EventProvider over the control's connection point container.
    /// </summary>
    [ComEventInterface(typeof(__TimyUSB), typeof(__TimyUSB_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __TimyUSB_Event
    {
        /// <summary>
        /// Each event's delegate type has the same parameters as the __TimyUSB method of the same
        /// name. Changing one of them means changing the other.
        /// </summary>
        event __TimyUSB_ConnectionOpenEventHandler ConnectionOpen;
        event __TimyUSB_ConnectionClosedEventHandler ConnectionClosed;
        event __TimyUSB_ErrorEventHandler Error;
        event __TimyUSB_ErrorInternalEventHandler ErrorInternal;
        event __TimyUSB_MessageEventHandler Message;
        event __TimyUSB_PnPConnectEventHandler PnPConnect;
        event __TimyUSB_PnPRemoveEventHandler PnPRemove;
        event __TimyUSB_ProgressEventHandler Progress;
        event __TimyUSB_SendCompleteEventHandler SendComplete;
        event __TimyUSB_UpdateCompletedEventHandler UpdateCompleted;
        event __TimyUSB_USBInputEventHandler USBInput;
        event __TimyUSB_USBInputRawEventHandler USBInputRaw;
    }
    /// <summary>
    /// Because this is a dispinterface, the control calls these methods through IDispatch::Invoke
    /// by DispIds 1 to 12. Their declaration order doesn't matter, but each DispId must stay with
    /// its method.
    /// </summary>
    [ComImport, Guid("27374713-3D5F-4BCA-99C9-A045A167319C"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __TimyUSB
    {
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ConnectionOpen();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        void ConnectionClosed();
        /// <summary>
        /// code and text are in-out by reference, so a handler receives variables it can assign to.
        /// The strings cross as BSTRs in both directions.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Error([In, Out] ref int code, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string text);
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ErrorInternal([In, Out] ref int code, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string text);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        void Message([In, Out, MarshalAs(UnmanagedType.BStr)] ref string text);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        void PnPConnect();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)]
        void PnPRemove();
        /// <summary>
        /// A handler that turns these into a percentage should guard against maxNumBytes being 0,
        /// because int division by zero throws, and should widen to long first. For example,
        /// NumBytes 512 and maxNumBytes 2048 give 512 * 100 / 2048 = 25. Once NumBytes passes
        /// 21,474,836, however, NumBytes * 100 wraps past int.MaxValue in unchecked code and yields
        /// a wrong value.
        /// </summary>
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Progress([In, Out] ref int NumBytes, [In, Out] ref int maxNumBytes);
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SendComplete();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
        void UpdateCompleted();
        /// <summary>
        /// data arrives as a BSTR by reference. USBInputRaw, by contrast, takes no arguments, so a
        /// handler for it gets no data from the call itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(11)]
        void USBInput([In, Out, MarshalAs(UnmanagedType.BStr)] ref string data);
        [DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void USBInputRaw();
    }
    /// <summary>
    /// ComVisible(false) keeps these delegates out of anything exported to COM; they serve only
    /// managed subscribers to the __TimyUSB_Event events.
    /// </summary>
    [ComVisible(false)]
    public delegate void __TimyUSB_ConnectionClosedEventHandler();
    [ComVisible(false)]
    public delegate void __TimyUSB_ConnectionOpenEventHandler();
    /// <summary>
    /// Both parameters are ref so they match the In, Out arguments of Error on __TimyUSB. The same
    /// holds for ErrorInternal.
    /// </summary>
    [ComVisible(false)]
    public delegate void __TimyUSB_ErrorEventHandler([In, Out] ref int code, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string text);
    [ComVisible(false)]
    public delegate void __TimyUSB_ErrorInternalEventHandler([In, Out] ref int code, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string text);
    [ComVisible(false)]
    public delegate void __TimyUSB_MessageEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string text);
    [ComVisible(false)]
    public delegate void __TimyUSB_PnPConnectEventHandler();
    [ComVisible(false)]
    public delegate void __TimyUSB_PnPRemoveEventHandler();
    /// <summary>
    /// The ints are ref to match the sink's In, Out arguments, so a handler gets variables it could
    /// overwrite rather than copies.
    /// </summary>
    [ComVisible(false)]
    public delegate void __TimyUSB_ProgressEventHandler([In, Out] ref int NumBytes, [In, Out] ref int maxNumBytes);
    [ComVisible(false)]
    public delegate void __TimyUSB_SendCompleteEventHandler();
    [ComVisible(false)]
    public delegate void __TimyUSB_USBInputEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string data);
    [ComVisible(false)]
    public delegate void __TimyUSB_USBInputRawEventHandler();
    /// <summary>
    /// The delegate takes no parameters, matching UpdateCompleted on __TimyUSB. A handler learns
    /// only that the event fired.
    /// </summary>
    [ComVisible(false)]
    public delegate void __TimyUSB_UpdateCompletedEventHandler();
}
