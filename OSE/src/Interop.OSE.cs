/*
 * Wraps the COM objects of a discussion type library for .NET callers: sink helpers receive COM
 * event calls, event providers hook those sinks to an object's connection points, and imported
 * classes forward method calls to the COM coclasses. Each provider keeps the object's connection
 * point container and finds its one connection point lazily, on the first add. Each handler added
 * gets a new sink, which is advised and then kept in a list together with its cookie. Removing a
 * handler unadvises the first sink holding an equal delegate; after the last sink goes, the
 * provider releases the connection point so the next add starts over. Add and remove lock the
 * provider, so the list and the connection point always change together.
 */
#pragma warning disable 1591

namespace OSE
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Security.Permissions;
    using System.Runtime.CompilerServices;
    using Microsoft.Win32;
    
    
    /// <summary>
    ///_IOWSPostDataResponse_SinkHelper 的COM 源接口封送拆收器
    ///</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IOWSPostDataResponse_SinkHelper : _IOWSPostDataResponse
    {
        /// <summary>
        /// The handler that Response forwards to. The provider sets it only after Advise has
        /// returned, so a call that arrives in that short gap finds null and is dropped.
        /// </summary>
        public _IOWSPostDataResponse_ResponseEventHandler m_ResponseDelegate;
        
        /// <summary>
        /// The cookie that Advise returned for this sink. remove_Response passes it to Unadvise,
        /// which disconnects exactly this sink and no other.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// COM calls this through _IOWSPostDataResponse. It passes code and response unchanged to
        /// the handler and does nothing when no handler is set.
        /// </summary>
        public void Response(int code, string response)
        {
            if ((m_ResponseDelegate != null))
            {
                m_ResponseDelegate(code, response);
            }
        }
        
        /// <summary>
        /// This constructor is internal, so only code in this assembly, such as the provider, can
        /// create sinks. Both fields start empty and are filled in after Advise.
        /// </summary>
        internal _IOWSPostDataResponse_SinkHelper()
        {
            m_dwCookie = 0;
            m_ResponseDelegate = null;
        }
    }
    
    /// <summary>
    ///_IOWSPostDataResponse_EventProvider
    ///</summary>
    internal sealed partial class _IOWSPostDataResponse_EventProvider : _IOWSPostDataResponse_Event, IDisposable
    {
        
        /// <summary>
        /// The object given to the constructor, cast to the container interface. It is kept for the
        /// provider's whole life, so Init can look up the connection point again after a full
        /// release.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one entry for each successful add, in the order they were added. Like
        /// m_ConnectionPoint, it is null before the first add and again after the last removal.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null means the provider is not connected: add then calls Init, and remove treats the
        /// provider as empty.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point for the interface whose IID is built from the 16 bytes
        /// below, then starts an empty sink list. If FindConnectionPoint throws, neither field is
        /// assigned and the exception reaches whoever called add.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint connectionPoint;
            System.Guid _IOWSPostDataResponse_NativeIID = new System.Guid(new byte[] {154, 222, 234, 189, 101, 194, 208, 17, 188, 237, 0, 160, 201, 10, 181, 15});
            m_ConnectionPointContainer.FindConnectionPoint(ref _IOWSPostDataResponse_NativeIID, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Every call makes its own sink and its own Advise, even for a delegate that was already
        /// added. Adding one handler twice therefore makes it run twice per event, and it takes two
        /// removes to stop it.
        /// </summary>
        public void add_Response(_IOWSPostDataResponse_ResponseEventHandler value)
        {
            // Locks on the provider object itself. Every add and remove takes this same lock, so
            // the null check, Init and the list changes cannot interleave between threads.
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                _IOWSPostDataResponse_SinkHelper sinkHelper;
                sinkHelper = new _IOWSPostDataResponse_SinkHelper();
                int cookie;
                cookie = 0;
                // If Advise throws, the sink is never put in the list and the finally block
                // releases the lock. The connection point that Init found stays stored.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // The list holds only sinks that were advised successfully, each already carrying
                // its delegate.
                sinkHelper.m_ResponseDelegate = value;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Example: sinks A (handler h1) and B (handler h2) were added in that order. Removing h2:
        /// count is 2, index 0 misses, index 1 matches, B is removed and unadvised, and because 2
        /// &gt; 1 the connection point stays. Removing h1 after that: count is 1, A matches and is
        /// unadvised, then the connection point is released and both fields reset.
        /// </summary>
        public void remove_Response(_IOWSPostDataResponse_ResponseEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count;
                // m_aEventSinkHelpers is null before the first add and again after the last sink is
                // removed; then there is nothing to remove.
                count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index;
                index = 0;
                // A handler that was never added, or null, matches no sink; the loop runs to the
                // end and the method returns without changing anything.
                if ((0 < count))
                {
                    do 
                    {
                        _IOWSPostDataResponse_SinkHelper sinkHelper;
                        sinkHelper = ((_IOWSPostDataResponse_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Delegate.Equals compares target and method, so a new delegate for the
                        // same method on the same object still matches. The null check skips sinks
                        // whose delegate was never set.
                        if (sinkHelper.m_ResponseDelegate != null && sinkHelper.m_ResponseDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // count is the size taken before RemoveAt, so 1 < count means at least
                            // one advised sink is still in the list.
                            if ((1 < count))
                            {
                                break;
                            }
                            // The last sink is gone: the runtime wrapper for the connection point
                            // is released and both fields go back to null. The next add calls Init
                            // again and gets a fresh connection point from the container.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only stores the container; no COM call happens until the first add. An object that lacks
        /// the container interface makes the cast throw InvalidCastException. Null passes the cast
        /// and fails later, inside Init.
        /// </summary>
        public _IOWSPostDataResponse_EventProvider(object container)
        {
            m_ConnectionPointContainer = ((UCOMIConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Invokes the Finalize method that reflection finds as a non-public instance method of
        /// this type. It then suppresses finalization so the garbage collector does not run it a
        /// second time.
        /// </summary>
        public void Dispose()
        {
            GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    ///_IOSEDiscussionEvents_SinkHelper 的COM 源接口封送拆收器
    ///</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IOSEDiscussionEvents_SinkHelper : _IOSEDiscussionEvents
    {
        
        /// <summary>
        /// There is one delegate slot for each event of _IOSEDiscussionEvents. The provider fills
        /// only one slot per sink, so when COM raises the other event on that sink, the call does
        /// nothing.
        /// </summary>
        public _IOSEDiscussionEvents_DiscussionDeleteEventHandler m_DiscussionDeleteDelegate;
        
        public _IOSEDiscussionEvents_DiscussionChangeEventHandler m_DiscussionChangeDelegate;
        
        /// <summary>
        /// Holds the Advise cookie; both remove methods of the provider pass it to Unadvise.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Forwards the id that COM passes in for the deleted item.
        /// </summary>
        public void DiscussionDelete(int lID)
        {
            if ((m_DiscussionDeleteDelegate != null))
            {
                m_DiscussionDeleteDelegate(lID);
            }
        }
        
        /// <summary>
        /// Hands the Discussion object to the handler exactly as COM marshalled it in.
        /// </summary>
        public void DiscussionChange(Discussion lDiscussion)
        {
            if ((m_DiscussionChangeDelegate != null))
            {
                m_DiscussionChangeDelegate(lDiscussion);
            }
        }
        
        /// <summary>
        /// Starts with both delegate slots empty. The add method that creates the sink fills in
        /// exactly one of them.
        /// </summary>
        internal _IOSEDiscussionEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_DiscussionDeleteDelegate = null;
            m_DiscussionChangeDelegate = null;
        }
    }
    
    /// <summary>
    ///_IOSEDiscussionEvents_EventProvider
    ///</summary>
    internal sealed partial class _IOSEDiscussionEvents_EventProvider : _IOSEDiscussionEvents_Event, IDisposable
    {
        
        /// <summary>
        /// Used only by Init. It is kept so the provider can reconnect after a full release.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds the sinks for DiscussionDelete and DiscussionChange in one list. Each remove
        /// method looks only at its own delegate slot.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        private UCOMIConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Same lazy lookup as the other providers, with this interface's own IID. Neither field
        /// changes if the lookup throws.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint connectionPoint;
            System.Guid _IOSEDiscussionEvents_NativeIID = new System.Guid(new byte[] {210, 222, 234, 189, 101, 194, 208, 17, 188, 237, 0, 160, 201, 10, 181, 15});
            m_ConnectionPointContainer.FindConnectionPoint(ref _IOSEDiscussionEvents_NativeIID, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Creates a sink that reacts only to the delete event. A handler added here must be
        /// removed through remove_DiscussionDelete.
        /// </summary>
        public void add_DiscussionDelete(_IOSEDiscussionEvents_DiscussionDeleteEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // The first add, or the first add after a full release, connects here.
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                _IOSEDiscussionEvents_SinkHelper sinkHelper;
                sinkHelper = new _IOSEDiscussionEvents_SinkHelper();
                int cookie;
                cookie = 0;
                // If Advise throws, the lock is still released by the finally block and the list
                // is unchanged.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DiscussionDeleteDelegate = value;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only sinks whose delete slot holds an equal delegate can match. A change sink is never
        /// removed here, even if it holds the same delegate object.
        /// </summary>
        public void remove_DiscussionDelete(_IOSEDiscussionEvents_DiscussionDeleteEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count;
                // A remove before any add, or after the last removal, sees a null list and does
                // nothing.
                count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index;
                index = 0;
                if ((0 < count))
                {
                    do 
                    {
                        _IOSEDiscussionEvents_SinkHelper sinkHelper;
                        sinkHelper = ((_IOSEDiscussionEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (sinkHelper.m_DiscussionDeleteDelegate != null && sinkHelper.m_DiscussionDeleteDelegate.Equals(value))
                        {
                            // The sink is removed from the list before Unadvise. Index index is not
                            // reused, because the loop always breaks after a match.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Example: one delete sink and one change sink, so count is 2.
                            // Removing the delete handler breaks here, and the change sink stays
                            // advised on the same connection point.
                            if ((1 < count))
                            {
                                break;
                            }
                            // This is reached only when the list held one sink before the removal.
                            // After it, the next add of either event calls Init again.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Makes a separate sink and a separate Advise for the change event, so each change handler
        /// gets its own cookie.
        /// </summary>
        public void add_DiscussionChange(_IOSEDiscussionEvents_DiscussionChangeEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                _IOSEDiscussionEvents_SinkHelper sinkHelper;
                sinkHelper = new _IOSEDiscussionEvents_SinkHelper();
                int cookie;
                cookie = 0;
                // The cookie from this Advise is stored on the sink before the sink is listed, so
                // a later remove can always unadvise it.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DiscussionChangeDelegate = value;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Mirrors remove_DiscussionDelete, but tests the change slot. Removing a handler that is
        /// not found leaves every sink in place.
        /// </summary>
        public void remove_DiscussionChange(_IOSEDiscussionEvents_DiscussionChangeEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count;
                count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index;
                index = 0;
                if ((0 < count))
                {
                    do 
                    {
                        _IOSEDiscussionEvents_SinkHelper sinkHelper;
                        sinkHelper = ((_IOSEDiscussionEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Sinks made by add_DiscussionDelete have a null change slot and are
                        // skipped by this check.
                        if (sinkHelper.m_DiscussionChangeDelegate != null && sinkHelper.m_DiscussionChangeDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            // The count in count is from before removal. A value above 1 means sinks
                            // for this or the other event remain advised.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((1 < count))
                            {
                                break;
                            }
                            // Both fields are reset together, so a later remove sees a null list,
                            // and a later add sees a null connection point.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Stores the container without calling COM. The cast fails right away for an object that
        /// does not implement the container interface.
        /// </summary>
        public _IOSEDiscussionEvents_EventProvider(object container)
        {
            m_ConnectionPointContainer = ((UCOMIConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Same cleanup as the other providers: a reflective Finalize call, then the finalizer is
        /// suppressed.
        /// </summary>
        public void Dispose()
        {
            GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    ///_IOSEGlobalEvents_SinkHelper 的COM 源接口封送拆收器
    ///</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IOSEGlobalEvents_SinkHelper : _IOSEGlobalEvents
    {
        /// <summary>
        /// Slot for the enumerate event of _IOSEGlobalEvents, set only on sinks made by
        /// add_DiscussionsEnumerate.
        /// </summary>
        public _IOSEGlobalEvents_DiscussionsEnumerateEventHandler m_DiscussionsEnumerateDelegate;
        
        /// <summary>
        /// Slot for the argument-less event, set only on sinks made by add_SubscriptionAdd.
        /// </summary>
        public _IOSEGlobalEvents_SubscriptionAddEventHandler m_SubscriptionAddDelegate;
        
        /// <summary>
        /// Advise cookie, later passed to Unadvise when its handler is removed.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Hands the Discussions collection from COM to the handler without touching it.
        /// </summary>
        public void DiscussionsEnumerate(Discussions lDiscussions)
        {
            if ((m_DiscussionsEnumerateDelegate != null))
            {
                m_DiscussionsEnumerateDelegate(lDiscussions);
            }
        }
        
        /// <summary>
        /// The event carries no data, so the handler is invoked with no arguments.
        /// </summary>
        public void SubscriptionAdd()
        {
            if ((m_SubscriptionAddDelegate != null))
            {
                m_SubscriptionAddDelegate();
            }
        }
        
        /// <summary>
        /// Neither slot is set yet; the creating add fills exactly one of them after Advise.
        /// </summary>
        internal _IOSEGlobalEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_DiscussionsEnumerateDelegate = null;
            m_SubscriptionAddDelegate = null;
        }
    }
    
    /// <summary>
    ///_IOSEGlobalEvents_EventProvider
    ///</summary>
    internal sealed partial class _IOSEGlobalEvents_EventProvider : _IOSEGlobalEvents_Event, IDisposable
    {
        
        /// <summary>
        /// Kept so that Init can run again after the connection point has been released.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Mixes the sinks of both global events. Its Count decides when the connection point is
        /// released.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Shared by the sinks of both events; it is released only when the list would become
        /// empty.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Finds the connection point for _IOSEGlobalEvents using the IID below and creates the
        /// list. Nothing is assigned if the lookup throws.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint connectionPoint;
            System.Guid _IOSEGlobalEvents_NativeIID = new System.Guid(new byte[] {216, 222, 234, 189, 101, 194, 208, 17, 188, 237, 0, 160, 201, 10, 181, 15});
            m_ConnectionPointContainer.FindConnectionPoint(ref _IOSEGlobalEvents_NativeIID, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Creates and advises one sink per call, so duplicate handlers run once for each time they
        /// were added.
        /// </summary>
        public void add_DiscussionsEnumerate(_IOSEGlobalEvents_DiscussionsEnumerateEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                _IOSEGlobalEvents_SinkHelper sinkHelper;
                sinkHelper = new _IOSEGlobalEvents_SinkHelper();
                int cookie;
                cookie = 0;
                // Advise runs under the provider lock, so no remove can release the connection
                // point in the middle of this add.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DiscussionsEnumerateDelegate = value;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes only the first sink whose enumerate slot equals value. Any later duplicates stay
        /// advised.
        /// </summary>
        public void remove_DiscussionsEnumerate(_IOSEGlobalEvents_DiscussionsEnumerateEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count;
                count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index;
                index = 0;
                if ((0 < count))
                {
                    do 
                    {
                        _IOSEGlobalEvents_SinkHelper sinkHelper;
                        sinkHelper = ((_IOSEGlobalEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        // The null check keeps subscription sinks, whose enumerate slot is empty,
                        // from being compared.
                        if (sinkHelper.m_DiscussionsEnumerateDelegate != null && sinkHelper.m_DiscussionsEnumerateDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Example: three sinks, so count is 3. Removing one leaves two, the
                            // loop breaks here, and the shared connection point stays open.
                            if ((1 < count))
                            {
                                break;
                            }
                            // Runs only when the removed sink was the only one. Later events reach
                            // no handler until the next add reconnects.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// A separate sink for the subscription event; it uses the same connection point as the
        /// enumerate sinks.
        /// </summary>
        public void add_SubscriptionAdd(_IOSEGlobalEvents_SubscriptionAddEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                _IOSEGlobalEvents_SinkHelper sinkHelper;
                sinkHelper = new _IOSEGlobalEvents_SinkHelper();
                int cookie;
                cookie = 0;
                // On failure the exception propagates after the finally block unlocks, and no sink
                // is listed.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_SubscriptionAddDelegate = value;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Handles a null list, a handler that was never added, and duplicates the same way as the
        /// other remove methods.
        /// </summary>
        public void remove_SubscriptionAdd(_IOSEGlobalEvents_SubscriptionAddEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count;
                count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index;
                index = 0;
                if ((0 < count))
                {
                    do 
                    {
                        _IOSEGlobalEvents_SinkHelper sinkHelper;
                        sinkHelper = ((_IOSEGlobalEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Compares only the subscription slot, so enumerate sinks never match
                        // here.
                        if (sinkHelper.m_SubscriptionAddDelegate != null && sinkHelper.m_SubscriptionAddDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // A value above 1 means that at least one sink of either global event
                            // still needs the connection point.
                            if ((1 < count))
                            {
                                break;
                            }
                            // Both fields are cleared so the provider returns to its state right
                            // after construction.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// No connection is made here. Failures in the container's lookup show up at the first add.
        /// </summary>
        public _IOSEGlobalEvents_EventProvider(object container)
        {
            m_ConnectionPointContainer = ((UCOMIConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Same reflective Finalize call and suppression as the other providers.
        /// </summary>
        public void Dispose()
        {
            GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    ///_IOSEDiscussionsEvents_SinkHelper 的COM 源接口封送拆收器
    ///</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IOSEDiscussionsEvents_SinkHelper : _IOSEDiscussionsEvents
    {
        /// <summary>
        /// Delegate types differ from the global-event sink's, so this sink cannot serve
        /// _IOSEGlobalEvents handlers.
        /// </summary>
        public _IOSEDiscussionsEvents_DiscussionsEnumerateEventHandler m_DiscussionsEnumerateDelegate;
        
        /// <summary>
        /// Set only on sinks that add_DiscussionAdd creates.
        /// </summary>
        public _IOSEDiscussionsEvents_DiscussionAddEventHandler m_DiscussionAddDelegate;
        
        /// <summary>
        /// Cookie returned by Advise, used when unadvising.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Forwards the collection to the handler; does nothing when this sink was made for the
        /// other event.
        /// </summary>
        public void DiscussionsEnumerate(Discussions lDiscussions)
        {
            if ((m_DiscussionsEnumerateDelegate != null))
            {
                m_DiscussionsEnumerateDelegate(lDiscussions);
            }
        }
        
        /// <summary>
        /// Forwards the new Discussion object to the handler when one is set.
        /// </summary>
        public void DiscussionAdd(Discussion lDiscussion)
        {
            if ((m_DiscussionAddDelegate != null))
            {
                m_DiscussionAddDelegate(lDiscussion);
            }
        }
        
        /// <summary>
        /// Both slots begin null; the provider sets one after Advise.
        /// </summary>
        internal _IOSEDiscussionsEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_DiscussionsEnumerateDelegate = null;
            m_DiscussionAddDelegate = null;
        }
    }
    
    /// <summary>
    ///_IOSEDiscussionsEvents_EventProvider
    ///</summary>
    internal sealed partial class _IOSEDiscussionsEvents_EventProvider : _IOSEDiscussionsEvents_Event, IDisposable
    {
        
        /// <summary>
        /// Only Init reads this, at the first add and again after each full release.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// The sinks of both events of _IOSEDiscussionsEvents, kept in the order they were added.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Shared by every sink in the list; its lifetime follows the list's.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Finds the connection point for _IOSEDiscussionsEvents through the container and starts
        /// the sink list.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint connectionPoint;
            System.Guid _IOSEDiscussionsEvents_NativeIID = new System.Guid(new byte[] {212, 222, 234, 189, 101, 194, 208, 17, 188, 237, 0, 160, 201, 10, 181, 15});
            m_ConnectionPointContainer.FindConnectionPoint(ref _IOSEDiscussionsEvents_NativeIID, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Adds one advised sink for the enumerate event under the provider lock.
        /// </summary>
        public void add_DiscussionsEnumerate(_IOSEDiscussionsEvents_DiscussionsEnumerateEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                _IOSEDiscussionsEvents_SinkHelper sinkHelper;
                sinkHelper = new _IOSEDiscussionsEvents_SinkHelper();
                int cookie;
                cookie = 0;
                // The cookie starts at 0 and is overwritten by Advise; only a successful Advise
                // leads to the sink being listed.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DiscussionsEnumerateDelegate = value;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unadvises the first sink whose enumerate slot equals value, and releases the connection
        /// point if that sink was the only one.
        /// </summary>
        public void remove_DiscussionsEnumerate(_IOSEDiscussionsEvents_DiscussionsEnumerateEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count;
                count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index;
                index = 0;
                if ((0 < count))
                {
                    do 
                    {
                        _IOSEDiscussionsEvents_SinkHelper sinkHelper;
                        sinkHelper = ((_IOSEDiscussionsEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        // A new delegate bound to the same method and target compares equal, so
                        // callers need not keep the original delegate instance.
                        if (sinkHelper.m_DiscussionsEnumerateDelegate != null && sinkHelper.m_DiscussionsEnumerateDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // count was read before RemoveAt. For example, a count of 2 leaves one
                            // sink, so the connection point must stay.
                            if ((1 < count))
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The DiscussionAdd handler gets its own sink and cookie, separate from any enumerate
        /// sinks.
        /// </summary>
        public void add_DiscussionAdd(_IOSEDiscussionsEvents_DiscussionAddEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                _IOSEDiscussionsEvents_SinkHelper sinkHelper;
                sinkHelper = new _IOSEDiscussionsEvents_SinkHelper();
                int cookie;
                cookie = 0;
                // Advise hands the sink to the COM object. From then on, DiscussionAdd calls on it
                // reach DiscussionAdd above.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DiscussionAddDelegate = value;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same search-and-unadvise steps as remove_DiscussionsEnumerate, but it tests the add
        /// slot.
        /// </summary>
        public void remove_DiscussionAdd(_IOSEDiscussionsEvents_DiscussionAddEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count;
                count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index;
                index = 0;
                if ((0 < count))
                {
                    do 
                    {
                        _IOSEDiscussionsEvents_SinkHelper sinkHelper;
                        sinkHelper = ((_IOSEDiscussionsEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Sinks made for the enumerate event have a null add slot and are skipped.
                        if (sinkHelper.m_DiscussionAddDelegate != null && sinkHelper.m_DiscussionAddDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if ((1 < count))
                            {
                                break;
                            }
                            // With the last sink gone, the connection point wrapper is released.
                            // Init must run before any further Advise.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Stores the container only; the first add does the COM lookup.
        /// </summary>
        public _IOSEDiscussionsEvents_EventProvider(object container)
        {
            m_ConnectionPointContainer = ((UCOMIConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Calls Finalize by reflection, then suppresses the finalizer so it does not run again.
        /// </summary>
        public void Dispose()
        {
            GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    /// An imported COM class. Creating it with new makes the runtime create the COM object with the
    /// class GUID, and each extern method forwards to that object's member with the given DispId.
    /// ComSourceInterfaces names _IOSEDiscussionEvents as its event source; the list in the string
    /// ends with two nulls. It also implements _IOSEDiscussionEvents_Event, the interface that
    /// _IOSEDiscussionEvents_EventProvider implements.
    /// </summary>
    [TypeLibType(((short)(2)))]
    [ClassInterface(((short)(0)))]
    [Guid("BDEADEDA-C265-11D0-BCED-00A0C90AB50F")]
    [ComSourceInterfaces("OSE._IOSEDiscussionEvents\0\0")]
    [ComImport()]
    public class DiscussionClass : IOSEDiscussion, Discussion, _IOSEDiscussionEvents_Event
    {
        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Commit();
        
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Delete();
        
        /// <summary>
        /// EntireThread is marked In, so the COM side's changes to it are not copied back.
        /// </summary>
        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Close([In()] bool EntireThread);
        
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Activate();
    }
    
    /// <summary>
    /// An imported COM class with no event source listed, so it has no event provider here. Both
    /// methods forward to the COM object by their DispIds.
    /// </summary>
    [TypeLibType(((short)(2)))]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("BDEADEDC-C265-11D0-BCED-00A0C90AB50F")]
    [ComImport()]
    public class DiscussionServerClass : IOSEDiscussionServer, DiscussionServer
    {
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Delete();
        
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetAsDefault();
    }
    
    /// <summary>
    /// An imported, enumerable COM collection. foreach over it goes through GetEnumerator, which
    /// needs the named CustomMarshalers assembly at run time to wrap the COM enumerator as an
    /// IEnumerator.
    /// </summary>
    [TypeLibType(((short)(2)))]
    [Guid("BDEADEDD-C265-11D0-BCED-00A0C90AB50F")]
    [ComImport()]
    [ClassInterface(((short)(0)))]
    public class DiscussionServersClass : IOSEDiscussionServers, DiscussionServers, System.Collections.IEnumerable
    {
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarsh" +
            "aler, CustomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03" +
            "f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        
        /// <summary>
        /// Both strings travel as BSTRs by reference, in and out, so the COM side can overwrite the
        /// caller's variables. The new server comes back as a DiscussionServer interface.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DiscussionServer Add(
                    [In()]
                    [Out()]
                    [MarshalAs(UnmanagedType.BStr)]
                    ref string FriendlyName, 
                    [In()]
                    [Out()]
                    [MarshalAs(UnmanagedType.BStr)]
                    ref string ServerAddress);
    }
    
    /// <summary>
    /// An imported COM collection whose event source is _IOSEDiscussionsEvents, the interface whose
    /// sinks _IOSEDiscussionsEvents_EventProvider advises. Its enumeration works the same way as
    /// DiscussionServersClass.
    /// </summary>
    [TypeLibType(((short)(2)))]
    [ComSourceInterfaces("OSE._IOSEDiscussionsEvents\0\0")]
    [ClassInterface(((short)(0)))]
    [Guid("BDEADEDB-C265-11D0-BCED-00A0C90AB50F")]
    [ComImport()]
    public class DiscussionsClass : IOSEDiscussions, Discussions, _IOSEDiscussionsEvents_Event, System.Collections.IEnumerable
    {
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarsh" +
            "aler, CustomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03" +
            "f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        
        /// <summary>
        /// All three arguments are marked Optional and are marshalled as BSTRs by reference in both
        /// directions, so the caller's variables can change. The created item comes back as a
        /// Discussion interface.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Discussion Add(
                    [In()]
                    [Out()]
                    [Optional()]
                    [MarshalAs(UnmanagedType.BStr)]
                    ref string Subject, 
                    [In()]
                    [Out()]
                    [Optional()]
                    [MarshalAs(UnmanagedType.BStr)]
                    ref string Text, 
                    [In()]
                    [Out()]
                    [Optional()]
                    [MarshalAs(UnmanagedType.BStr)]
                    ref string Bookmark);
    }
}
#pragma warning restore 1591
