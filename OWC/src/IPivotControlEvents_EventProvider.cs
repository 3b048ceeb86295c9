/*
 * Bridges the component's COM connection-point events to .NET events. Each handler added to one of
 * the seven events gets its own sink helper, which is subscribed with Advise and kept, with its
 * cookie, in one list shared by all events. Init looks the connection point up lazily on the first
 * add, and the last removal releases it, after which the next add looks it up again. The add and
 * remove accessors of every event lock this object because they all read and change the same list
 * and connection point. The constructor only stores the container, so nothing is subscribed until
 * an add runs.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OWC
{
    internal sealed partial class IPivotControlEvents_EventProvider : IPivotControlEvents_Event, IDisposable
    {
        /// <summary>
        /// The constructor sets this from the wrapped COM object. Init asks it for the connection
        /// point each time a subscription cycle starts.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer
            m_ConnectionPointContainer;

        /// <summary>
        /// Holds one sink helper per added handler, whatever its event. It is null before the first
        /// add and again after the last remove, and it is set in Init and cleared on the last
        /// remove together with m_ConnectionPoint.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// The connection point the sinks are advised on. Null means no subscription is active and
        /// the next add must call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the event connection point and starts an empty sink list. It is called only
        /// from an add accessor, under the lock, when m_ConnectionPoint is null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
            // The interface ID of the event source to connect to, built from 16 bytes in the
            // Guid(byte[]) layout.
            Guid guid = new Guid(new byte[16]
            {
                160,
                165,
                174,
                43,
                67,
                159,
                209,
                17,
                143,
                12,
                0,
                96,
                8,
                147,
                181,
                51
            });
            // A failed lookup surfaces as an exception from the interop call and propagates out of
            // the add accessor before any sink is advised or stored.
            m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
            m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) connectionPoint;
            // The list is created here, so it lives as long as one connection-point lookup, and
            // the last remove drops both together.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Add subscribes a new sink for the handler, and remove finds the first sink holding an
        /// equal delegate and unsubscribes it. The other six events repeat this pattern and differ
        /// only in which helper field they set and test.
        /// </summary>
        public event IPivotControlEvents_SelectionChangeEventHandler SelectionChange
        {
            add
            {
                // Locks this instance so that concurrent add and remove calls cannot race on the
                // shared list, the connection point or Init.
                lock (this)
                {
                    // Lazy start: the first add, or the first add after the last remove released
                    // everything, looks the connection point up again.
                    if (m_ConnectionPoint == null)
                        Init();
                    // A separate helper is made for each handler, even for a delegate already
                    // added. Adding the same handler twice creates two sinks with two cookies, and
                    // each remove then takes away one.
                    IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                        new IPivotControlEvents_SinkHelper();
                    int pdwCookie = 0;
                    // Advise hooks the helper to the COM source and returns the cookie that
                    // identifies this subscription, which Unadvise needs later.
                    m_ConnectionPoint.Advise(controlEventsSinkHelper,
                         out pdwCookie);
                    controlEventsSinkHelper.m_dwCookie = pdwCookie;
                    controlEventsSinkHelper.m_SelectionChangeDelegate =
                        value;
                    // The helper is stored only after Advise returns, so a throwing Advise leaves
                    // no list entry behind.
                    m_aEventSinkHelpers.Add(controlEventsSinkHelper);
                }
            }
            remove
            {
                lock (this)
                {
                    // Nothing has been added since construction or since the last teardown, so
                    // there is nothing to unsubscribe.
                    if (m_aEventSinkHelpers == null)
                        return;
                    // count is taken before any removal. The loop stops at the first match, so the
                    // list is never indexed after RemoveAt shifts it.
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 >= count)
                        return;
                    do
                    {
                        IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                         (IPivotControlEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Only this event's field is tested, so helpers created for other events
                        // are skipped. A null value never matches, so removing null does nothing,
                        // and a delegate that was never added ends the loop with no change.
                        if (controlEventsSinkHelper.m_SelectionChangeDelegate !=
                            null && controlEventsSinkHelper.m_SelectionChangeDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            // Unsubscribes with the cookie saved at add time, before any teardown,
                            // so the connection point is still held.
                            m_ConnectionPoint.Unadvise(controlEventsSinkHelper.
                            m_dwCookie);
                            // count is the size before RemoveAt, so count <= 1 means the list is
                            // now empty. For example, one Click sink followed by one
                            // SelectionChange sink gives count 2. Removing the SelectionChange
                            // handler skips the Click helper at index 0, whose SelectionChange
                            // field is null, matches at index 1 and keeps the connection point for
                            // the Click sink.
                            if (count <= 1)
                            {
                                // With the last sink gone, the connection-point wrapper is
                                // released and both fields are reset, so the next add runs Init
                                // again.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                    } while (index < count);
                }
            }
        }

        /// <summary>
        /// ViewChange follows the SelectionChange pattern, storing and matching the handler in
        /// m_ViewChangeDelegate. Its sinks share the one list, so removing the last ViewChange
        /// handler releases the connection point only if no other event's sink remains.
        /// </summary>
        public event IPivotControlEvents_ViewChangeEventHandler ViewChange
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                        new IPivotControlEvents_SinkHelper();
                    int pdwCookie = 0;
                    m_ConnectionPoint.Advise(controlEventsSinkHelper,
                         out pdwCookie);
                    controlEventsSinkHelper.m_dwCookie = pdwCookie;
                    controlEventsSinkHelper.m_ViewChangeDelegate = value;
                    m_aEventSinkHelpers.Add(controlEventsSinkHelper);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 >= count)
                        return;
                    do
                    {
                        IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                         (IPivotControlEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (controlEventsSinkHelper.m_ViewChangeDelegate !=
                            null && controlEventsSinkHelper.m_ViewChangeDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(controlEventsSinkHelper.
                            m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                    } while (index < count);
                }
            }
        }

        /// <summary>
        /// Click uses m_ClickDelegate in the same way. All events share one connection point, so
        /// every handler added to any event means one more Advise on it, and each sink has just one
        /// of its delegate fields set.
        /// </summary>
        public event IPivotControlEvents_ClickEventHandler Click
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                        new IPivotControlEvents_SinkHelper();
                    int pdwCookie = 0;
                    m_ConnectionPoint.Advise(controlEventsSinkHelper,
                         out pdwCookie);
                    controlEventsSinkHelper.m_dwCookie = pdwCookie;
                    controlEventsSinkHelper.m_ClickDelegate = value;
                    m_aEventSinkHelpers.Add(controlEventsSinkHelper);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 >= count)
                        return;
                    do
                    {
                        IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                         (IPivotControlEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (controlEventsSinkHelper.m_ClickDelegate !=
                            null && controlEventsSinkHelper.m_ClickDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(controlEventsSinkHelper.
                            m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                    } while (index < count);
                }
            }
        }

        /// <summary>
        /// DblClick keys on m_DblClickDelegate. Delegates are compared with Equals, so a handler
        /// built from the same target and method as the added one matches and is removed.
        /// </summary>
        public event IPivotControlEvents_DblClickEventHandler DblClick
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                        new IPivotControlEvents_SinkHelper();
                    int pdwCookie = 0;
                    m_ConnectionPoint.Advise(controlEventsSinkHelper,
                         out pdwCookie);
                    controlEventsSinkHelper.m_dwCookie = pdwCookie;
                    controlEventsSinkHelper.m_DblClickDelegate = value;
                    m_aEventSinkHelpers.Add(controlEventsSinkHelper);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 >= count)
                        return;
                    do
                    {
                        IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                         (IPivotControlEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (controlEventsSinkHelper.m_DblClickDelegate !=
                            null && controlEventsSinkHelper.m_DblClickDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(controlEventsSinkHelper.
                            m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                    } while (index < count);
                }
            }
        }

        /// <summary>
        /// Query sets and tests m_QueryDelegate. As in the other remove accessors, only the first
        /// equal sink is taken out per call.
        /// </summary>
        public event IPivotControlEvents_QueryEventHandler Query
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                        new IPivotControlEvents_SinkHelper();
                    int pdwCookie = 0;
                    m_ConnectionPoint.Advise(controlEventsSinkHelper,
                         out pdwCookie);
                    controlEventsSinkHelper.m_dwCookie = pdwCookie;
                    controlEventsSinkHelper.m_QueryDelegate = value;
                    m_aEventSinkHelpers.Add(controlEventsSinkHelper);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 >= count)
                        return;
                    do
                    {
                        IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                         (IPivotControlEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (controlEventsSinkHelper.m_QueryDelegate !=
                            null && controlEventsSinkHelper.m_QueryDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(controlEventsSinkHelper.
                            m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                    } while (index < count);
                }
            }
        }

        /// <summary>
        /// PivotTableChange stores its handler in m_PivotTableChangeDelegate. Add and remove
        /// otherwise behave as for SelectionChange, including the lazy Init and the release when
        /// the list empties.
        /// </summary>
        public event IPivotControlEvents_PivotTableChangeEventHandler PivotTableChange
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                        new IPivotControlEvents_SinkHelper();
                    int pdwCookie = 0;
                    m_ConnectionPoint.Advise(controlEventsSinkHelper,
                         out pdwCookie);
                    controlEventsSinkHelper.m_dwCookie = pdwCookie;
                    controlEventsSinkHelper.m_PivotTableChangeDelegate = value;
                    m_aEventSinkHelpers.Add(controlEventsSinkHelper);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 >= count)
                        return;
                    do
                    {
                        IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                         (IPivotControlEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (controlEventsSinkHelper.
                             m_PivotTableChangeDelegate != null && controlEventsSinkHelper.
                             m_PivotTableChangeDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(controlEventsSinkHelper.
                            m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                    } while (index < count);
                }
            }
        }

        /// <summary>
        /// QueryComplete uses m_QueryCompleteDelegate under the same lock and list. Removing a
        /// handler that was never added finds no match and leaves every sink and the connection
        /// point in place.
        /// </summary>
        public event IPivotControlEvents_QueryCompleteEventHandler QueryComplete
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                        new IPivotControlEvents_SinkHelper();
                    int pdwCookie = 0;
                    m_ConnectionPoint.Advise(controlEventsSinkHelper,
                         out pdwCookie);
                    controlEventsSinkHelper.m_dwCookie = pdwCookie;
                    controlEventsSinkHelper.m_QueryCompleteDelegate = value;
                    m_aEventSinkHelpers.Add(controlEventsSinkHelper);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 >= count)
                        return;
                    do
                    {
                        IPivotControlEvents_SinkHelper controlEventsSinkHelper =
                         (IPivotControlEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (controlEventsSinkHelper.
                             m_QueryCompleteDelegate != null && controlEventsSinkHelper.
                             m_QueryCompleteDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(controlEventsSinkHelper.
                            m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                    } while (index < count);
                }
            }
        }

        /// <summary>
        /// Only casts and stores the wrapped object, and a cast that fails throws
        /// InvalidCastException here. Nothing touches a connection point until the first add.
        /// </summary>
        public IPivotControlEvents_EventProvider(object rcwObj)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)rcwObj;
        }

        /// <summary>
        /// Runs Finalize directly so that teardown happens now, and SuppressFinalize then keeps the
        /// garbage collector from finalizing this object a second time.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            GC.SuppressFinalize(this);
        }
    }
}
