/*
 * Bridges a COM object's outgoing _IawsdcEvents connection point to .NET delegates for the
 * OnProgress and OnComplete events. Each add call creates its own sink helper, registers it with
 * Advise, and keeps the returned cookie and the client delegate in a list. The matching remove
 * call finds that helper by delegate equality and calls Unadvise with its cookie. The connection
 * point is looked up lazily on the first add, released when the last helper is removed or on
 * Dispose, and looked up again by a later add. Every public method locks on the provider instance,
 * so the list and the connection point change under one lock.
 */
namespace ACTIVEXLib
{
    using System.Runtime.InteropServices;
    using System;
    using System.Collections;
    
    
    /// <summary>
    /// Event interface implementation for the 'Interop.ACTIVEXLib._IawsdcEvents' interface.
    /// </summary>
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    internal sealed partial class _IawsdcEvents_EventProvider : _IawsdcEvents_Event, IDisposable
    {
        /// <summary>
        /// Reference to the 'Connection point container' object instantiated by this event-provider.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// ArrayList that is used to keep track of the 'Event Sink Helper' objects instantiated by this event-provider.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Reference to the 'Connection point' object used by this event-provider to connect to the objects that implement 'Interop.ACTIVEXLib._IawsdcEvents' .
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Init helper function for the private data members of this class.
        /// <code>CONNECT [using the 'Init'][-advise-][_IawsdcEvents_SinkHelper->][Client_Delegate]</code>
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void Init()
        {
            // Looks up the connection point for the event interface identified by this IID. The
            // connection point and the helper list are always set together, so a non-null
            // connection point implies a live list.
            UCOMIConnectionPoint tmpConnectionPoint = null;
            Guid tmpIID = new System.Guid(new byte[] { 106, 169, 129, 48, 229, 181, 147, 73, 191, 247, 181, 139, 138, 96, 218, 5 });
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            m_ConnectionPoint = tmpConnectionPoint;
            // A fresh list is created on every Init, because the last remove or Dispose set the
            // list to null.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// <code>CONNECT [using the 'add_OnProgress'][-advise-][_IawsdcEvents_SinkHelper->][Client_Delegate]</code>
        /// </summary>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void add_OnProgress(_IawsdcEvents_OnProgressEventHandler eventDelegate)
        {
            // Locks on this instance so concurrent add, remove and Dispose calls cannot interleave
            // list edits with Advise or Unadvise calls.
            System.Threading.Monitor.Enter(this);
            try
            {
                // A null connection point means none was found yet, or it was released by the last
                // remove or by Dispose, so the lookup runs again here.
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                // Each subscription gets its own helper and cookie, even when the same delegate is
                // added twice; each such add then needs its own remove.
                _IawsdcEvents_SinkHelper tmp_SinkHelper = new _IawsdcEvents_SinkHelper();
                int tmpCookie;
                m_ConnectionPoint.Advise(tmp_SinkHelper, out tmpCookie);
                // The cookie is stored on the helper so the remove methods and Dispose can pass it
                // to Unadvise later.
                tmp_SinkHelper.m_dwCookie = tmpCookie;
                // Only the OnProgress slot is filled, so this helper's OnComplete delegate stays
                // null and the OnComplete remove search skips it.
                tmp_SinkHelper.m_OnProgressDelegate = eventDelegate;
                this.m_aEventSinkHelpers.Add(tmp_SinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// <code>DISCONNECT [using the 'remove_OnProgress'][-unadvise-][_IawsdcEvents_SinkHelper->][Client_Delegate]</code>
        /// </summary>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void remove_OnProgress(_IawsdcEvents_OnProgressEventHandler eventDelegate)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // A null list means nothing has been advised since the last release, so there is
                // nothing to unadvise.
                if ((m_aEventSinkHelpers == null))
                {
                    return;
                }
                // The count is captured before any removal, so tmpCount equal to 1 means the
                // matching helper was the only one left.
                int tmpCount = m_aEventSinkHelpers.Count;
                for (int index = 0; (index < tmpCount); index = (index + 1))
                {
                    _IawsdcEvents_SinkHelper tmp_SinkHelper = ((_IawsdcEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                    // Delegate Equals compares target and method, so an equal delegate built anew
                    // still matches. Only the first matching helper is removed, and the loop stops
                    // at the break.
                    if (((tmp_SinkHelper.m_OnProgressDelegate != null) 
                                && (tmp_SinkHelper.m_OnProgressDelegate.Equals(eventDelegate) == true)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmp_SinkHelper.m_dwCookie);
                        // Example: with an OnProgress and an OnComplete helper, tmpCount is 2, so
                        // removing one keeps the connection point; removing the other sees
                        // tmpCount 1 and releases it.
                        if ((tmpCount == 1))
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        ;
                        break;
                    }
                    ;
                }
                ;
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// <code>CONNECT [using the 'add_OnComplete'][-advise-][_IawsdcEvents_SinkHelper->][Client_Delegate]</code>
        /// </summary>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void add_OnComplete(_IawsdcEvents_OnCompleteEventHandler eventDelegate)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                _IawsdcEvents_SinkHelper tmp_SinkHelper = new _IawsdcEvents_SinkHelper();
                int tmpCookie;
                m_ConnectionPoint.Advise(tmp_SinkHelper, out tmpCookie);
                tmp_SinkHelper.m_dwCookie = tmpCookie;
                // Mirrors add_OnProgress but fills only the OnComplete slot, so one helper never
                // carries both delegates.
                tmp_SinkHelper.m_OnCompleteDelegate = eventDelegate;
                this.m_aEventSinkHelpers.Add(tmp_SinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// <code>DISCONNECT [using the 'remove_OnComplete'][-unadvise-][_IawsdcEvents_SinkHelper->][Client_Delegate]</code>
        /// </summary>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void remove_OnComplete(_IawsdcEvents_OnCompleteEventHandler eventDelegate)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers == null))
                {
                    return;
                }
                int tmpCount = m_aEventSinkHelpers.Count;
                for (int index = 0; (index < tmpCount); index = (index + 1))
                {
                    _IawsdcEvents_SinkHelper tmp_SinkHelper = ((_IawsdcEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                    // Helpers created by add_OnProgress have a null OnComplete delegate and fail
                    // this test, so each remove only touches helpers of its own event.
                    if (((tmp_SinkHelper.m_OnCompleteDelegate != null) 
                                && (tmp_SinkHelper.m_OnCompleteDelegate.Equals(eventDelegate) == true)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmp_SinkHelper.m_dwCookie);
                        // Releasing the connection point and clearing both fields returns the
                        // provider to its initial state, so the next add calls Init again.
                        if ((tmpCount == 1))
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        ;
                        break;
                    }
                    ;
                }
                ;
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Constructor for the '_IawsdcEvents_EventProvider' object.
        /// </summary>
        /// <param name="pConnectionPointContainer">'Connection Point Container' object used to connect to the object that implements 'Interop.ACTIVEXLib._IawsdcEvents'.</param>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public _IawsdcEvents_EventProvider(object pConnectionPointContainer)
        {
            // The argument is cast straight to the container interface, so an object that does not
            // implement it fails here with an invalid cast.
            m_ConnectionPointContainer = ((UCOMIConnectionPointContainer)(pConnectionPointContainer));
        }
        
        /// <summary>
        /// Dispose helper function for the '_IawsdcEvents_EventProvider' object.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        public void Dispose()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // A null connection point means there are no live advisories, so Dispose does
                // nothing and a second call is harmless.
                if ((m_ConnectionPoint != null))
                {
                    // Every remaining helper is unadvised with its own cookie before the
                    // connection point is released, whichever event it serves.
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < tmpCount); index = (index + 1))
                    {
                        _IawsdcEvents_SinkHelper tmp_SinkHelper = ((_IawsdcEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        m_ConnectionPoint.Unadvise(tmp_SinkHelper.m_dwCookie);
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            // Runs after the lock is released and even when nothing was connected.
            System.GC.SuppressFinalize(this);
        }
    }
}
