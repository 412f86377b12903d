/*
 * Bridges .NET add/remove calls for twelve events to a COM connection point, found through the
 * container object given to the constructor. Each add_ call finds the connection point on first
 * use through Init, makes a __TimyUSB_SinkHelper that carries just that one handler, advises it,
 * and lists it with its cookie. Each remove_ call unadvises the first listed helper whose slot for
 * that event equals the handler. When the last helper goes, the connection point is released and
 * it and the list are set to null, so the next add starts again through Init. Every add, remove
 * and the finalizer lock on the instance, so they run one at a time; Dispose runs the finalizer
 * body at once and keeps the GC from running it again.
 */
namespace GARLEDOR {
    using System;
    using System.Runtime.InteropServices;
    using System.Collections;
    internal sealed partial class __TimyUSB_EventProvider: __TimyUSB_Event, IDisposable {
        /// <summary>
        /// Set once by the constructor and kept for the object's whole life, so Init can look up
        /// the connection point again after the last handler is removed and it was released.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One helper per added handler, in the order added. It is null before the first add and
        /// after the last remove; remove_ methods check this and do nothing then.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means no subscription is live. Each add_ method tests it to decide whether to call
        /// Init first, and the finalizer tests it to decide whether there is anything to unadvise.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Asks the container for the connection point of the interface whose GUID
        /// typeof(__TimyUSB).GUID gives, and starts a fresh, empty helper list. Called only while
        /// the lock is held and m_ConnectionPoint is null, so it replaces a list that was set to
        /// null on the last remove.
        /// </summary>
        private void Init(){
            System.Runtime.InteropServices.ComTypes.IConnectionPoint cp;
            System.Guid g;
            // FindConnectionPoint takes the GUID by ref, so it has to sit in a local variable
            // rather than be passed as a property value.
            g= typeof(__TimyUSB).GUID;
            m_ConnectionPointContainer.FindConnectionPoint( ref g, out cp);
            m_ConnectionPoint = cp;
            m_aEventSinkHelpers= new System.Collections.ArrayList();
        }
        /// <summary>
        /// One COM subscription is made per handler, not one shared sink. Adding the same handler
        /// twice gives two helpers and two cookies, so the event reaches it twice until it is
        /// removed twice.
        /// </summary>
        public void add_ConnectionOpen(__TimyUSB_ConnectionOpenEventHandler handler){
            System.Threading.Monitor.Enter(this);
// Lazy setup: the first add after construction, or after the last remove released the point, runs
// Init; later adds reuse the same point and list.
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            // Advise hands back the cookie that is the only key for Unadvise later. The helper is
            // listed only after Advise returns, so if Advise throws, nothing is listed and the
            // finally still releases the lock.
            m_ConnectionPoint.Advise( sh, out cookie );
            // The cookie is kept on the helper itself, so a remove_ can unadvise exactly the
            // subscription it finds.
            sh.m_dwCookie= cookie;
            sh.m_ConnectionOpenDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Finds the first listed helper whose ConnectionOpen slot equals the handler (delegate
        /// equality: same method and target), unadvises it and drops it from the list. If the
        /// handler was never added, or nothing is listed, it returns without change.
        /// </summary>
        public void remove_ConnectionOpen(__TimyUSB_ConnectionOpenEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                // n is the count before removal. The loop always stops right after the one match,
                // so removing an item while counting on n never reads past the shrunken list.
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    // The null test skips helpers made for other events, whose ConnectionOpen slot
                    // was never set.
                    if( sh.m_ConnectionOpenDelegate != null && sh.m_ConnectionOpenDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        // n > 1 means other helpers were listed besides this one and still hold
                        // their subscriptions, so the connection point stays. Example: helpers for
                        // Message and Error are listed; removing Message has n = 2 and stops here,
                        // leaving one helper.
                        if( n > 1 )
                            break;
                        // Reached only when n was 1, so the list is now empty. Continuing the
                        // example, removing Error then has n = 1: the point is released and both
                        // fields become null, and the next add of any event calls Init again.
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps as add_ConnectionOpen, but the handler goes into the helper's
        /// ConnectionClosed slot, so each helper carries a handler for one event only.
        /// </summary>
        public void add_ConnectionClosed(__TimyUSB_ConnectionClosedEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_ConnectionClosedDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches only on the ConnectionClosed slot; as in remove_ConnectionOpen, removing the
        /// last listed helper of any event releases the shared connection point.
        /// </summary>
        public void remove_ConnectionClosed(__TimyUSB_ConnectionClosedEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_ConnectionClosedDelegate != null && sh.m_ConnectionClosedDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Adds one helper and one COM subscription for an Error handler, running Init first if no
        /// connection point is held.
        /// </summary>
        public void add_Error(__TimyUSB_ErrorEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_ErrorDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Removes the first Error helper equal to the handler; other listed helpers of any event
        /// keep the connection point alive.
        /// </summary>
        public void remove_Error(__TimyUSB_ErrorEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_ErrorDelegate != null && sh.m_ErrorDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same lazy-init, advise and list steps, storing the handler in the ErrorInternal slot.
        /// </summary>
        public void add_ErrorInternal(__TimyUSB_ErrorInternalEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_ErrorInternalDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches on the ErrorInternal slot; helpers for every other event are skipped by the null
        /// test.
        /// </summary>
        public void remove_ErrorInternal(__TimyUSB_ErrorInternalEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_ErrorInternalDelegate != null && sh.m_ErrorInternalDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps for the Message event; the cookie from Advise is stored on the helper before
        /// it is listed.
        /// </summary>
        public void add_Message(__TimyUSB_MessageEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_MessageDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Removes at most one Message helper per call, even if the same handler was added several
        /// times.
        /// </summary>
        public void remove_Message(__TimyUSB_MessageEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_MessageDelegate != null && sh.m_MessageDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps for PnPConnect; the handler sits in its own helper apart from any other
        /// PnPConnect handlers.
        /// </summary>
        public void add_PnPConnect(__TimyUSB_PnPConnectEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_PnPConnectDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches on the PnPConnect slot; with nothing listed (list null) it returns at once.
        /// </summary>
        public void remove_PnPConnect(__TimyUSB_PnPConnectEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_PnPConnectDelegate != null && sh.m_PnPConnectDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps for PnPRemove, under the same lock as every other add and remove.
        /// </summary>
        public void add_PnPRemove(__TimyUSB_PnPRemoveEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_PnPRemoveDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches on the PnPRemove slot; if this was the only listed helper, the connection point
        /// is released and the list set to null.
        /// </summary>
        public void remove_PnPRemove(__TimyUSB_PnPRemoveEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_PnPRemoveDelegate != null && sh.m_PnPRemoveDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps for Progress: find the point if needed, advise a new helper, keep its cookie,
        /// list it.
        /// </summary>
        public void add_Progress(__TimyUSB_ProgressEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_ProgressDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches on the Progress slot; stops after the first match, so duplicates need one remove
        /// each.
        /// </summary>
        public void remove_Progress(__TimyUSB_ProgressEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_ProgressDelegate != null && sh.m_ProgressDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps for SendComplete.
        /// </summary>
        public void add_SendComplete(__TimyUSB_SendCompleteEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_SendCompleteDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches on the SendComplete slot; an unknown handler leaves the list and the point
        /// unchanged.
        /// </summary>
        public void remove_SendComplete(__TimyUSB_SendCompleteEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_SendCompleteDelegate != null && sh.m_SendCompleteDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps for UpdateCompleted.
        /// </summary>
        public void add_UpdateCompleted(__TimyUSB_UpdateCompletedEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_UpdateCompletedDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches on the UpdateCompleted slot, by delegate equality rather than by reference.
        /// </summary>
        public void remove_UpdateCompleted(__TimyUSB_UpdateCompletedEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_UpdateCompletedDelegate != null && sh.m_UpdateCompletedDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps for USBInput.
        /// </summary>
        public void add_USBInput(__TimyUSB_USBInputEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_USBInputDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches on the USBInput slot; removing the last helper of any kind ends the whole
        /// subscription.
        /// </summary>
        public void remove_USBInput(__TimyUSB_USBInputEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_USBInputDelegate != null && sh.m_USBInputDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Same steps for USBInputRaw.
        /// </summary>
        public void add_USBInputRaw(__TimyUSB_USBInputRawEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_ConnectionPoint == null ){
                Init();
            }
            __TimyUSB_SinkHelper sh= new __TimyUSB_SinkHelper();
            int cookie= 0;
            m_ConnectionPoint.Advise( sh, out cookie );
            sh.m_dwCookie= cookie;
            sh.m_USBInputRawDelegate= handler;
            m_aEventSinkHelpers.Add( sh );
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Matches on the USBInputRaw slot, and follows the same rules for the last-helper release
        /// as the other eleven remove_ methods.
        /// </summary>
        public void remove_USBInputRaw(__TimyUSB_USBInputRawEventHandler handler){
            System.Threading.Monitor.Enter(this);
try{            if( m_aEventSinkHelpers != null ){
                int n= m_aEventSinkHelpers.Count;
                for( int i= 0; i < n; i++ ){
                    __TimyUSB_SinkHelper sh= (__TimyUSB_SinkHelper)m_aEventSinkHelpers[i];
                    if( sh.m_USBInputRawDelegate != null && sh.m_USBInputRawDelegate.Equals(handler) ){
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                        if( n > 1 )
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint= null;
                        m_aEventSinkHelpers= null;
                        break;
                    }
                }
            }
        }finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Only stores the container, cast to IConnectionPointContainer (an object without that
        /// interface fails the cast here). No connection point is looked up until the first add.
        /// </summary>
        public __TimyUSB_EventProvider(object container) {
            m_ConnectionPointContainer= (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
        }
        ~__TimyUSB_EventProvider(){
            // Unadvises every listed helper and releases the connection point. A finalizer must not
            // throw, so a failing Unadvise or release is ignored.
            System.Threading.Monitor.Enter(this);
// With no live subscription there is nothing to unadvise or release. When it is non-null the list
// is non-null too, since both are set together in Init and cleared together on the last remove.
try{            if( m_ConnectionPoint != null ){
                foreach( __TimyUSB_SinkHelper sh in m_aEventSinkHelpers ){
                    m_ConnectionPoint.Unadvise( sh.m_dwCookie );
                }
                // Dropped once, after all cookies are unadvised, because the point is still needed
                // for each Unadvise call.
                Marshal.ReleaseComObject(m_ConnectionPoint);
            }
        }catch(Exception){}finally{System.Threading.Monitor.Exit(this);}    }
        /// <summary>
        /// Invoking Object.Finalize by reflection dispatches to this class's finalizer override, so
        /// the unadvise and release run now, under the same lock. SuppressFinalize then keeps the
        /// GC from running that body a second time.
        /// </summary>
        public void Dispose(){
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
