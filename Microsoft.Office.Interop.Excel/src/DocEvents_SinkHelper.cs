namespace Microsoft.Office.Interop.Excel {
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    ///SinkHelper class for DocEvents
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class DocEvents_SinkHelper : DocEvents {
        /// <summary>
        /// RemotePivotTableChangeSync delegate
        /// </summary>
        public DocEvents_RemotePivotTableChangeSyncEventHandler m_RemotePivotTableChangeSyncDelegate;
        /// <summary>
        /// RemotePivotTableUpdate delegate
        /// </summary>
        public DocEvents_RemotePivotTableUpdateEventHandler m_RemotePivotTableUpdateDelegate;
        /// <summary>
        /// RemoteBeforeDelete delegate
        /// </summary>
        public DocEvents_RemoteBeforeDeleteEventHandler m_RemoteBeforeDeleteDelegate;
        /// <summary>
        /// RemoteChange delegate
        /// </summary>
        public DocEvents_RemoteChangeEventHandler m_RemoteChangeDelegate;
        /// <summary>
        /// BeforeDelete delegate
        /// </summary>
        public DocEvents_BeforeDeleteEventHandler m_BeforeDeleteDelegate;
        /// <summary>
        /// TableUpdate delegate
        /// </summary>
        public DocEvents_TableUpdateEventHandler m_TableUpdateDelegate;
        /// <summary>
        /// LensGalleryRenderComplete delegate
        /// </summary>
        public DocEvents_LensGalleryRenderCompleteEventHandler m_LensGalleryRenderCompleteDelegate;
        /// <summary>
        /// PivotTableChangeSync delegate
        /// </summary>
        public DocEvents_PivotTableChangeSyncEventHandler m_PivotTableChangeSyncDelegate;
        /// <summary>
        /// PivotTableBeforeDiscardChanges delegate
        /// </summary>
        public DocEvents_PivotTableBeforeDiscardChangesEventHandler m_PivotTableBeforeDiscardChangesDelegate;
        /// <summary>
        /// PivotTableBeforeCommitChanges delegate
        /// </summary>
        public DocEvents_PivotTableBeforeCommitChangesEventHandler m_PivotTableBeforeCommitChangesDelegate;
        /// <summary>
        /// PivotTableBeforeAllocateChanges delegate
        /// </summary>
        public DocEvents_PivotTableBeforeAllocateChangesEventHandler m_PivotTableBeforeAllocateChangesDelegate;
        /// <summary>
        /// PivotTableAfterValueChange delegate
        /// </summary>
        public DocEvents_PivotTableAfterValueChangeEventHandler m_PivotTableAfterValueChangeDelegate;
        /// <summary>
        /// PivotTableUpdate delegate
        /// </summary>
        public DocEvents_PivotTableUpdateEventHandler m_PivotTableUpdateDelegate;
        /// <summary>
        /// FollowHyperlink delegate
        /// </summary>
        public DocEvents_FollowHyperlinkEventHandler m_FollowHyperlinkDelegate;
        /// <summary>
        /// Change delegate
        /// </summary>
        public DocEvents_ChangeEventHandler m_ChangeDelegate;
        /// <summary>
        /// Calculate delegate
        /// </summary>
        public DocEvents_CalculateEventHandler m_CalculateDelegate;
        /// <summary>
        /// Deactivate delegate
        /// </summary>
        public DocEvents_DeactivateEventHandler m_DeactivateDelegate;
        /// <summary>
        /// Activate delegate
        /// </summary>
        public DocEvents_ActivateEventHandler m_ActivateDelegate;
        /// <summary>
        /// BeforeRightClick delegate
        /// </summary>
        public DocEvents_BeforeRightClickEventHandler m_BeforeRightClickDelegate;
        /// <summary>
        /// BeforeDoubleClick delegate
        /// </summary>
        public DocEvents_BeforeDoubleClickEventHandler m_BeforeDoubleClickDelegate;
        /// <summary>
        /// SelectionChange delegate
        /// </summary>
        public DocEvents_SelectionChangeEventHandler m_SelectionChangeDelegate;
        /// <summary>
        /// Delegate Cookie
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Constructor
        /// </summary>
        internal DocEvents_SinkHelper() {
            // The cookie stays 0 until the provider stores the value returned by Advise.
            m_dwCookie = 0;
        }
        /// <summary>
        /// Handler for RemotePivotTableChangeSync
        /// </summary>
        public void  RemotePivotTableChangeSync (PivotTable PT) {
            // Every handler follows the same rule. A null delegate means no .NET receiver for this
            // event, so the call returns and the event is dropped. An exception thrown by the
            // delegate is not caught here and passes back out to the caller.
            if (null != m_RemotePivotTableChangeSyncDelegate) {
                m_RemotePivotTableChangeSyncDelegate(PT);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for RemotePivotTableUpdate
        /// </summary>
        public void  RemotePivotTableUpdate (PivotTable PT) {
            if (null != m_RemotePivotTableUpdateDelegate) {
                m_RemotePivotTableUpdateDelegate(PT);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for RemoteBeforeDelete
        /// </summary>
        public void  RemoteBeforeDelete () {
            if (null != m_RemoteBeforeDeleteDelegate) {
                // Delegates with no arguments are called the same way. The event carries no data,
                // so the handler can only react to the notification itself.
                m_RemoteBeforeDeleteDelegate();
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for RemoteChange
        /// </summary>
        public void  RemoteChange (Range Target) {
            if (null != m_RemoteChangeDelegate) {
                m_RemoteChangeDelegate(Target);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for BeforeDelete
        /// </summary>
        public void  BeforeDelete () {
            if (null != m_BeforeDeleteDelegate) {
                m_BeforeDeleteDelegate();
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for TableUpdate
        /// </summary>
        public void  TableUpdate (TableObject Target) {
            if (null != m_TableUpdateDelegate) {
                // The Target table object is passed to the delegate as received, and no null check
                // is made on it.
                m_TableUpdateDelegate(Target);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for LensGalleryRenderComplete
        /// </summary>
        public void  LensGalleryRenderComplete () {
            if (null != m_LensGalleryRenderCompleteDelegate) {
                m_LensGalleryRenderCompleteDelegate();
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for PivotTableChangeSync
        /// </summary>
        public void  PivotTableChangeSync (PivotTable Target) {
            if (null != m_PivotTableChangeSyncDelegate) {
                m_PivotTableChangeSyncDelegate(Target);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for PivotTableBeforeDiscardChanges
        /// </summary>
        public void  PivotTableBeforeDiscardChanges (PivotTable Target, int Reason, int ItemIndex) {
            if (null != m_PivotTableBeforeDiscardChangesDelegate) {
                // Reason and ItemIndex are passed through unchanged. This event has no Cancel
                // argument, so the handler cannot stop the discard from here.
                m_PivotTableBeforeDiscardChangesDelegate(Target, Reason, ItemIndex);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for PivotTableBeforeCommitChanges
        /// </summary>
        public void  PivotTableBeforeCommitChanges (PivotTable Target, int Reason, int ItemIndex, ref bool Cancel) {
            if (null != m_PivotTableBeforeCommitChangesDelegate) {
                // Cancel is passed by reference. A value the handler writes is returned to the
                // application through this method's parameter, and the application uses it to
                // decide whether to go on with the commit.
                m_PivotTableBeforeCommitChangesDelegate(Target, Reason, ItemIndex, ref Cancel);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for PivotTableBeforeAllocateChanges
        /// </summary>
        public void  PivotTableBeforeAllocateChanges (PivotTable Target, int Reason, int ItemIndex, ref bool Cancel) {
            if (null != m_PivotTableBeforeAllocateChangesDelegate) {
                // As with commit, the handler's write to Cancel goes back to the application. If
                // no delegate is set, Cancel keeps the value the application sent.
                m_PivotTableBeforeAllocateChangesDelegate(Target, Reason, ItemIndex, ref Cancel);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for PivotTableAfterValueChange
        /// </summary>
        public void  PivotTableAfterValueChange (PivotTable Target, Range ChangedRange) {
            if (null != m_PivotTableAfterValueChangeDelegate) {
                // Both the pivot table and the changed range are forwarded in the order the
                // application supplies them.
                m_PivotTableAfterValueChangeDelegate(Target, ChangedRange);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for PivotTableUpdate
        /// </summary>
        public void  PivotTableUpdate (PivotTable Target) {
            if (null != m_PivotTableUpdateDelegate) {
                m_PivotTableUpdateDelegate(Target);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for FollowHyperlink
        /// </summary>
        public void  FollowHyperlink (Hyperlink Target) {
            if (null != m_FollowHyperlinkDelegate) {
                m_FollowHyperlinkDelegate(Target);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for Change
        /// </summary>
        public void  Change (Range Target) {
            if (null != m_ChangeDelegate) {
                m_ChangeDelegate(Target);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for Calculate
        /// </summary>
        public void  Calculate () {
            if (null != m_CalculateDelegate) {
                m_CalculateDelegate();
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for Deactivate
        /// </summary>
        public void  Deactivate () {
            if (null != m_DeactivateDelegate) {
                m_DeactivateDelegate();
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for Activate
        /// </summary>
        public void  Activate () {
            if (null != m_ActivateDelegate) {
                m_ActivateDelegate();
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for BeforeRightClick
        /// </summary>
        public void  BeforeRightClick (Range Target, ref bool Cancel) {
            if (null != m_BeforeRightClickDelegate) {
                // Cancel travels back to the application by reference. A handler that sets it to
                // true asks the application to skip its own right-click handling.
                m_BeforeRightClickDelegate(Target, ref Cancel);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for BeforeDoubleClick
        /// </summary>
        public void  BeforeDoubleClick (Range Target, ref bool Cancel) {
            if (null != m_BeforeDoubleClickDelegate) {
                // Same by-reference Cancel as BeforeRightClick, here for the double-click action.
                m_BeforeDoubleClickDelegate(Target, ref Cancel);
            } else {
            } // EventHandler is null, no event receiver
        }
        /// <summary>
        /// Handler for SelectionChange
        /// </summary>
        public void  SelectionChange (Range Target) {
            if (null != m_SelectionChangeDelegate) {
                // Target is the range passed by the application for the new selection. It is
                // handed to the delegate without being copied or checked.
                m_SelectionChangeDelegate(Target);
            } else {
            } // EventHandler is null, no event receiver
        }
    }
}
