/*
 * Connects .NET handlers for a BeforeRefresh and AfterRefresh event pair to a COM connection
 * point. The constructor stores the connection point container, and the first add calls Init. Init
 * looks up the connection point for a fixed interface ID and creates the helper list. Each add
 * advises a new sink helper and records its cookie and handler. Each remove finds the helper by
 * handler and unadvises it by cookie; removing the last helper releases the connection point so
 * the next add starts again. All four accessors lock on the instance.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Reflection;

namespace Microsoft.Office.Interop.Excel
{
	[ClassInterface(ClassInterfaceType.None)]
	internal sealed partial class RefreshEvents_EventProvider : RefreshEvents_Event, System.IDisposable 
	{
		/// <summary>
		/// A null value here tells the next add to call Init again; it is reset to null when the
		/// last sink helper is removed.
		/// </summary>
		private UCOMIConnectionPoint m_ConnectionPoint = null;
		/// <summary>
		/// Holds one sink helper per registered handler, each carrying the cookie needed to
		/// unadvise it; it is null before Init and after the last removal.
		/// </summary>
		private ArrayList m_aEventSinkHelpers = null;
        private UCOMIConnectionPointContainer m_ConnectionPointContainer = null;
        public void Dispose()
        {
            // C# cannot call Finalize directly, so it is invoked through reflection, which
            // dispatches to this instance's finalizer; SuppressFinalize then stops the garbage
            // collector from running it a second time.
            typeof(object).GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
	
		private void Init()
		{
            UCOMIConnectionPoint connectionPoint;
            Guid g = new Guid(new byte[] { 27, 68, 2, 0, 0, 0, 0, 0, 192, 0, 0, 0, 0, 0, 0, 70 });
            // Depends on the container stored by the constructor.
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}
	
		public void add_BeforeRefresh(RefreshEvents_BeforeRefreshEventHandler eventSink)
		{
            // Locking on the instance serialises the add and remove accessors, so Init runs once
            // per cycle and the list is never changed concurrently.
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();

                RefreshEvents_SinkHelper eventSinkHelper = new RefreshEvents_SinkHelper();
                int cookie = 0;
                // The cookie from Advise is the only way to detach this helper later, so it is
                // stored on the helper.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);

                eventSinkHelper.m_dwCookie = cookie;
                // Only the BeforeRefresh field is set, so remove_AfterRefresh never matches this
                // helper.
                eventSinkHelper.m_BeforeRefreshDelegate = eventSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
		}
	
		public void remove_BeforeRefresh (RefreshEvents_BeforeRefreshEventHandler eventSink)
		{
            System.Threading.Monitor.Enter(this);
            try
            {
                // iMax is read before any removal, so a value of 1 means this list held only the
                // helper about to go; a null list gives 0 and skips the loop.
                int iMax = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;

                for (int i = 0; i < iMax; i++)
                {
                    // Find the helper that is helping the caller remove
                    // its sink from our event notification list
                    RefreshEvents_SinkHelper eventSinkHelper = (RefreshEvents_SinkHelper)
                        m_aEventSinkHelpers[i];

                    // Delegate Equals compares target and method, and only the first match is
                    // removed, so a handler added twice needs two removes.
                    if (eventSinkHelper.m_BeforeRefreshDelegate != null &&
                        eventSinkHelper.m_BeforeRefreshDelegate.Equals(eventSink))
                    {
                        // First remove sink helper from our list of sink helpers
                        m_aEventSinkHelpers.RemoveAt(i);

                        // Now tell the connection point to remove this sink from receiving events 
                        m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);

                        // Example: with two helpers, iMax is 2 and the connection stays; with one,
                        // the connection point is released and both fields are cleared, so the
                        // next add runs Init again.
                        if (iMax == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        // Stopping right after RemoveAt avoids walking indices that shifted and an
                        // iMax that is now stale.
                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
		}
			
		public void add_AfterRefresh(RefreshEvents_AfterRefreshEventHandler eventSink)
		{
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();

                RefreshEvents_SinkHelper eventSinkHelper = new RefreshEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);

                eventSinkHelper.m_dwCookie = cookie;
                // Mirrors add_BeforeRefresh but fills only the AfterRefresh field, so the helpers
                // of both events share one list and one connection point.
                eventSinkHelper.m_AfterRefreshDelegate = eventSink;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
		}
	
		public void remove_AfterRefresh (RefreshEvents_AfterRefreshEventHandler eventSink)
		{
            System.Threading.Monitor.Enter(this);
            try
            {
                int iMax = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;

                for (int i = 0; i < iMax; i++)
                {
                    // Find the helper that is helping the caller remove
                    // its sink from our event notification list
                    RefreshEvents_SinkHelper eventSinkHelper = (RefreshEvents_SinkHelper)
                        m_aEventSinkHelpers[i];

                    if (eventSinkHelper.m_AfterRefreshDelegate != null &&
                        eventSinkHelper.m_AfterRefreshDelegate.Equals(eventSink))
                    {
                        // First remove sink helper from our list of sink helpers
                        m_aEventSinkHelpers.RemoveAt(i);

                        // Now tell the connection point to remove this sink from receiving events 
                        m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);

                        if (iMax == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
		}
			
		public RefreshEvents_EventProvider(Object connectionPointContainer)
		{
            // The cast is the only work done here; no connection point is requested until a
            // handler is first added.
            this.m_ConnectionPointContainer = (UCOMIConnectionPointContainer)connectionPointContainer;
		}
	} // end of class RefreshEvents_EventProvider
}
