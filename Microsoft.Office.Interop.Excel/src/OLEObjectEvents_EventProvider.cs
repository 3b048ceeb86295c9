namespace Microsoft.Office.Interop.Excel {
    using System;
    using System.ComponentModel;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Collections;
    using System.Threading;
    using CultureInfo = System.Globalization.CultureInfo;

    /// <summary>
    ///Event provider class for OLEObjectEvents
    /// </summary>
    internal sealed partial class OLEObjectEvents_EventProvider : OLEObjectEvents_Event, System.IDisposable {
        /// <summary>
        /// Connection point container for source interface
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// ArrayList of Sink Helpers - store all advises from event sinks
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point for source interface
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Constructor - stores the pointer to Connection Point Container
        /// </summary>
        public OLEObjectEvents_EventProvider(Object RCWObject) {
            // The cast requires the wrapper to expose the connection point container interface;
            // otherwise construction throws InvalidCastException. Nothing else is set up until the
            // first handler is added.
            m_ConnectionPointContainer = (UCOMIConnectionPointContainer)RCWObject;
        }
        /// <summary>
        /// Finds a connection point for source interface and stores it
        /// </summary>
        private void  Init() {
            UCOMIConnectionPoint aConnectionPoint = null;
            // Interface identifier of the OLEObjectEvents source interface; it selects which
            // connection point the container returns.
            Guid aGuid = new Guid(0x24410, 0, 0, new byte[] {
                    0xC0,
                    0,
                    0,
                    0,
                    0,
                    0,
                    0,
                    0x46});
            m_ConnectionPointContainer.FindConnectionPoint(ref aGuid, out aConnectionPoint);
            m_ConnectionPoint = (UCOMIConnectionPoint)aConnectionPoint;
            // The sink list is created here, so a provider emptied by its last remove starts with
            // a fresh list when a handler is added again.
            m_aEventSinkHelpers = new ArrayList();
        }
        /// <summary>
        /// Adds a new delegate in a delegate chaing (multi-cast)
        ///</summary>
        public void  add_LostFocus(OLEObjectEvents_LostFocusEventHandler handler) {
            // The lock on this instance serializes add and remove, so Init runs once even when the
            // first two subscribers arrive together.
            Monitor.Enter(this);
            try  {
                // If this is the first advise - let's init our private members
                if (null == m_ConnectionPoint) Init();
                // Let's add our Sink to the Sink Collection
                OLEObjectEvents_SinkHelper aSinkHelper = new OLEObjectEvents_SinkHelper();
                int aCookie;
                // Each handler gets its own sink and its own advise. The cookie identifies that
                // one subscription for Unadvise. Adding the same handler twice creates two sinks,
                // and each remove drops only one of them.
                m_ConnectionPoint.Advise(aSinkHelper, out aCookie);
                aSinkHelper.m_dwCookie = aCookie;
                // The delegate is stored after Advise, so an event that arrives in between finds a
                // null delegate and is ignored.
                aSinkHelper.m_LostFocusDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            } finally  {
                Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Removes a multi-cast delegate from a chain
        ///</summary>
        public void  remove_LostFocus(OLEObjectEvents_LostFocusEventHandler handler) {
            Monitor.Enter(this);
            try  {
                // The count is read before removal. The loop breaks right after RemoveAt, so the
                // old bound is never used to index the shorter list.
                int aSize = null == m_aEventSinkHelpers ? 0 : m_aEventSinkHelpers.Count;
                for (int i = 0; i < aSize; i++) {
                    OLEObjectEvents_SinkHelper aSinkHelper = (OLEObjectEvents_SinkHelper) m_aEventSinkHelpers[i];  
                    // Matching uses delegate equality and stops at the first match. If no sink
                    // matches, nothing is unadvised.
                    if (null != aSinkHelper.m_LostFocusDelegate && aSinkHelper.m_LostFocusDelegate.Equals(handler)) {
                        // We found that item
                        m_aEventSinkHelpers.RemoveAt(i);
                        // Now let's unadvise the sink from a connection point
                        m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                        // Is it the last delegate we need to unadvise
                        if (aSize <= 1) {
                            // Let's release connection point
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            // After the last sink is removed, the connection point is released and
                            // both fields are cleared, so the next add runs Init again.
                            m_ConnectionPoint = null;
                            // Now let's cleanup
                            m_aEventSinkHelpers = null;
                        } 
                        break; //because we did what we want to do 
                    } 
                } 
            } finally  {
                Monitor.Exit(this);
            } 
        } 
        /// <summary>
        /// Adds a new delegate in a delegate chaing (multi-cast)
        ///</summary>
        public void  add_GotFocus(OLEObjectEvents_GotFocusEventHandler handler) {
            Monitor.Enter(this);
            try  {
                // If this is the first advise - let's init our private members
                if (null == m_ConnectionPoint) Init();
                // Let's add our Sink to the Sink Collection
                OLEObjectEvents_SinkHelper aSinkHelper = new OLEObjectEvents_SinkHelper();
                int aCookie;
                // Same subscription steps as add_LostFocus. Only the GotFocus delegate is set on
                // this sink.
                m_ConnectionPoint.Advise(aSinkHelper, out aCookie);
                aSinkHelper.m_dwCookie = aCookie;
                aSinkHelper.m_GotFocusDelegate = handler;
                m_aEventSinkHelpers.Add(aSinkHelper);
            } finally  {
                Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Removes a multi-cast delegate from a chain
        ///</summary>
        public void  remove_GotFocus(OLEObjectEvents_GotFocusEventHandler handler) {
            Monitor.Enter(this);
            try  {
                int aSize = null == m_aEventSinkHelpers ? 0 : m_aEventSinkHelpers.Count;
                for (int i = 0; i < aSize; i++) {
                    OLEObjectEvents_SinkHelper aSinkHelper = (OLEObjectEvents_SinkHelper) m_aEventSinkHelpers[i];  
                    // A sink created for LostFocus has a null GotFocus delegate, so it never
                    // matches here.
                    if (null != aSinkHelper.m_GotFocusDelegate && aSinkHelper.m_GotFocusDelegate.Equals(handler)) {
                        // We found that item
                        m_aEventSinkHelpers.RemoveAt(i);
                        // Now let's unadvise the sink from a connection point
                        m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
                        // Is it the last delegate we need to unadvise
                        if (aSize <= 1) {
                            // Let's release connection point
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            // Now let's cleanup
                            m_aEventSinkHelpers = null;
                        } 
                        break; //because we did what we want to do 
                    } 
                } 
            } finally  {
                Monitor.Exit(this);
            } 
        }
        public void Dispose () {
            // MethodInfo.Invoke dispatches virtually, so any Finalize override on this instance
            // runs now. SuppressFinalize then keeps the garbage collector from running it a second
            // time.
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize (this);
        }
    }
}
