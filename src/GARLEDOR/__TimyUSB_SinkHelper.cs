#pragma warning disable 1591

namespace GARLEDOR {

    using System;


    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __TimyUSB_SinkHelper : __TimyUSB {
        
      /// <summary>
      /// The constructor sets this to zero, and no method here reads or writes it afterwards; it is
      /// public so that other code can store a value in it.
      /// </summary>
      public int m_dwCookie;     
      /// <summary>
      /// Each delegate field is public and starts as null. The callback of the same name invokes it
      /// only when it is set, so an unset field turns that callback into a no-op.
      /// </summary>
      public __TimyUSB_ConnectionOpenEventHandler m_ConnectionOpenDelegate;
        
      public __TimyUSB_ConnectionClosedEventHandler m_ConnectionClosedDelegate;
        
      public __TimyUSB_ErrorEventHandler m_ErrorDelegate;
        
      public __TimyUSB_ErrorInternalEventHandler m_ErrorInternalDelegate;
        
      public __TimyUSB_MessageEventHandler m_MessageDelegate;
        
      public __TimyUSB_PnPConnectEventHandler m_PnPConnectDelegate;
        
      public __TimyUSB_PnPRemoveEventHandler m_PnPRemoveDelegate;
        
      public __TimyUSB_ProgressEventHandler m_ProgressDelegate;
        
      public __TimyUSB_SendCompleteEventHandler m_SendCompleteDelegate;
        
      public __TimyUSB_UpdateCompletedEventHandler m_UpdateCompletedDelegate;
        
      public __TimyUSB_USBInputEventHandler m_USBInputDelegate;
        
      public __TimyUSB_USBInputRawEventHandler m_USBInputRawDelegate;
        
      public void ConnectionOpen() {
          if (this.m_ConnectionOpenDelegate != null) {
              this.m_ConnectionOpenDelegate();
          }
          }
        
      public void ConnectionClosed() {
          if (this.m_ConnectionClosedDelegate != null) {
              this.m_ConnectionClosedDelegate();
          }
          }
        
      /// <summary>
      /// The ref arguments are handed to the delegate by reference, so any value the handler
      /// assigns to code or text is what this method's caller sees after the call returns.
      /// </summary>
      public void Error(ref int code, ref string text) {
          if (this.m_ErrorDelegate != null) {
              this.m_ErrorDelegate(ref code, ref text);
          }
          }
        
      public void ErrorInternal(ref int code, ref string text) {
          if (this.m_ErrorInternalDelegate != null) {
              this.m_ErrorInternalDelegate(ref code, ref text);
          }
          }
        
      public void Message(ref string text) {
          if (this.m_MessageDelegate != null) {
              this.m_MessageDelegate(ref text);
          }
          }
        
      public void PnPConnect() {
          if (this.m_PnPConnectDelegate != null) {
              this.m_PnPConnectDelegate();
          }
          }
        
      public void PnPRemove() {
          if (this.m_PnPRemoveDelegate != null) {
              this.m_PnPRemoveDelegate();
          }
          }
        
      /// <summary>
      /// Both counts pass through unchanged unless the handler reassigns them; no ratio or range
      /// check is made here.
      /// </summary>
      public void Progress(ref int numBytes, ref int maxNumBytes) {
          if (this.m_ProgressDelegate != null) {
              this.m_ProgressDelegate(ref numBytes, ref maxNumBytes);
          }
          }
        
      public void SendComplete() {
          if (this.m_SendCompleteDelegate != null) {
              this.m_SendCompleteDelegate();
          }
          }
        
      public void UpdateCompleted() {
          if (this.m_UpdateCompletedDelegate != null) {
              this.m_UpdateCompletedDelegate();
          }
          }
        
      public void USBInput(ref string data) {
          if (this.m_USBInputDelegate != null) {
              this.m_USBInputDelegate(ref data);
          }
          }
        
      public void USBInputRaw() {
          if (this.m_USBInputRawDelegate != null) {
              this.m_USBInputRawDelegate();
          }
          }
        
      /// <summary>
      /// The constructor is internal, so only code in this assembly can create the helper. The
      /// explicit null and zero assignments repeat the defaults that a new object already has.
      /// </summary>
      internal __TimyUSB_SinkHelper() {
        this.m_dwCookie = 0;
        this.m_ConnectionOpenDelegate = null;
        this.m_ConnectionClosedDelegate = null;
        this.m_ErrorDelegate = null;
        this.m_ErrorInternalDelegate = null;
        this.m_MessageDelegate = null;
        this.m_PnPConnectDelegate = null;
        this.m_PnPRemoveDelegate = null;
        this.m_ProgressDelegate = null;
        this.m_SendCompleteDelegate = null;
        this.m_UpdateCompletedDelegate = null;
        this.m_USBInputDelegate = null;
        this.m_USBInputRawDelegate = null;
      }
    }
}
#pragma warning restore 1591
