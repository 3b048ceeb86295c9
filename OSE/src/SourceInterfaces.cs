/*
 * Declares the managed side of a COM type library: two dispatch-style interfaces imported with
 * ComImport, delegates whose signatures copy those interfaces' methods, enums of numbered
 * constants, and one native event-record struct. None of these types hold state or logic. Calls on
 * the interfaces are routed by the runtime's COM interop to the underlying object, which picks the
 * member by its DispId. Many enums reuse a value under MIN, MAX or BEGIN/END names, and these
 * aliases mark the bounds of a range rather than adding a separate value.
 */
namespace OSE
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Members have no body and are marked InternalCall, so the runtime supplies the implementation
    /// through COM interop. The Guid and interface attributes must match the registered interface
    /// for the import to bind.
    /// </summary>
    [TypeLibTypeAttribute(((short)4112))]
    [GuidAttribute("BDEADE9A-C265-11D0-BCED-00A0C90AB50F")]
    [InterfaceTypeAttribute(((short)2))]
    [ComImport()]
    public interface _IOWSPostDataResponse
    {
        /// <summary>
        /// Late-bound callers reach Response by dispatch id 1, so changing the id breaks dispatch.
        /// Body crosses as a BSTR, the COM length-prefixed string.
        /// </summary>
        [DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Response([In()] int Status, [In()] [MarshalAs(UnmanagedType.BStr)] string Body);
        
    }

    /// <summary>
    /// Alias pairs bound the valid range: OWSAA_MIN and OWSAA_INSTANCEID are both 0, and OWSAA_MAX
    /// and OWSAA_ISADMIN are both 14, so a loop from MIN to MAX inclusive visits 15 indices.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSMiscApis_0001
    {
        OWSAA_MIN = 0,
        OWSAA_INSTANCEID = 0,
        OWSAA_NOTIFICATIONS = 1,
        OWSAA_DISCUSSIONS = 2,
        OWSAA_DISCUSSIONS_EXPIRY = 3,
        OWSAA_IMMEDTIMEOUT = 4,
        OWSAA_DAILYTIMEOUT = 5,
        OWSAA_WEEKLYTIMEOUT = 6,
        OWSAA_SUBSCRIPTIONSONFOLDERS = 7,
        OWSAA_RESTRICTDISCUSSIONSTOSERVER = 8,
        OWSAA_SMTPADMINEMAIL = 9,
        OWSAA_SMTPCONTACTEMAIL = 10,
        OWSAA_SMTPSERVER = 11,
        OWSAA_SVRCOLLABOBJECT = 12,
        OWSAA_AUTONAV = 13,
        OWSAA_ISADMIN = 14,
        OWSAA_MAX = 14,
    }


    /// <summary>
    /// Indices are grouped by value kind, and each group has its own MIN/MAX aliases: numeric is 0
    /// to 1, short is only 6, and string is 9 to 15. Values 2 to 5 and 7 to 8 have no name, so a
    /// loop from OWSCA_MIN to OWSCA_MAX passes through unnamed indices.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSComment_0003
    {
        OWSCA_MIN = 0,
        OWSCA_MINNUMERIC = 0,
        OWSCA_ID = 0,
        OWSCA_PARENTID = 1,
        OWSCA_MAXNUMERIC = 1,
        OWSCA_MINSHORT = 6,
        OWSCA_STATUS = 6,
        OWSCA_MAXSHORT = 6,
        OWSCA_MINSTRING = 9,
        OWSCA_COMMENTID = 9,
        OWSCA_BOOKMARK = 10,
        OWSCA_AUTHOR = 11,
        OWSCA_LOGINNAME = 12,
        OWSCA_SUBJECT = 13,
        OWSCA_TIMESTAMP = 14,
        OWSCA_COMMENT = 15,
        OWSCA_MAXSTRING = 15,
        OWSCA_MAX = 15,
    }


    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSMiscApis_0002
    {
        OWSCST_NONE = 0,
        OWSCST_NNTP = 1,
        OWSCST_MAPI = 2,
    }


    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSMiscApis_0003
    {
        OWSCO_DFTSRV = 0,
        OWSCO_DFTCLT = 1,
        OWSCO_CUSTOM = 2,
        OWSCO_ADMIN = 3,
    }


    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSCollaborationCallback_0002
    {
        OWSCD_THREAD = 1,
        OWSCD_CAPABILITY = 2,
        OWSCD_IDADDCOMMENT = 3,
    }


    /// <summary>
    /// Notification jobs occupy 0 to 2, and OWS_JOBID_NOTIFY_ALL at 3 closes that sub-range. The
    /// remaining jobs run from 4 to 8.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSMetadataStore_0004
    {
        OWS_JOBID_MIN = 0,
        OWS_JOBID_NOTIFY_MIN = 0,
        OWS_JOBID_NOTIFY_IMMEDIATE = 0,
        OWS_JOBID_NOTIFY_DAILY = 1,
        OWS_JOBID_NOTIFY_WEEKLY = 2,
        OWS_JOBID_NOTIFY_ALL = 3,
        OWS_JOBID_NOTIFY_MAX = 3,
        OWS_JOBID_ANALYZE_LOGS = 4,
        OWS_JOBID_DATABASE_OPS = 5,
        OWS_JOBID_DATABASE_BACKUP = 6,
        OWS_JOBID_SERVER_HEALTH = 7,
        OWS_JOBID_DOC_EVENTS = 8,
        OWS_JOBID_MAX = 8,
    }


    /// <summary>
    /// Each non-zero status is a distinct single bit (1, 2, 4, 8, 32), and OWSCS_LIVE is 0. There
    /// is no FlagsAttribute, so ToString on a combined value such as 10 prints the number instead
    /// of names.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSComment_0004
    {
        OWSCS_LIVE = 0,
        OWSCS_DELETED = 1,
        OWSCS_CLOSED = 2,
        OWSCS_THREADCLOSED = 4,
        OWSCS_ACTIVE = 8,
        OWSCS_DOCINREVIEW = 32,
    }


    /// <summary>
    /// Events fall into groups bracketed by BEGIN/END aliases: documents 0 to 4, comments 5 to 7
    /// and 9 to 10, and lists 11 to 14, with OWS_EVT_ALL at 8 between the two comment groups.
    /// OWS_EVT_INVALID is 15, one past OWS_EVT_MAX, so range checks against MAX exclude it.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSEventSubscription_0001
    {
        OWS_EVT_MIN = 0,
        OWS_EVT_DOCBEGIN = 0,
        OWS_EVT_DOCCREATE = 0,
        OWS_EVT_DOCMODIFY = 1,
        OWS_EVT_DOCDELETE = 2,
        OWS_EVT_DOCMOVE = 3,
        OWS_EVT_DOCALL = 4,
        OWS_EVT_DOCEND = 4,
        OWS_EVT_CMTBEGINFIRST = 5,
        OWS_EVT_CMTADD = 5,
        OWS_EVT_CMTDEL = 6,
        OWS_EVT_CMTALL = 7,
        OWS_EVT_CMTENDFIRST = 7,
        OWS_EVT_ALL = 8,
        OWS_EVT_CMTBEGINSECOND = 9,
        OWS_EVT_CMTCLOSE = 9,
        OWS_EVT_CMTACTIVATE = 10,
        OWS_EVT_CMTENDSECOND = 10,
        OWS_EVT_LISTBEGIN = 11,
        OWS_EVT_LISTADDITEM = 11,
        OWS_EVT_LISTEDITITEM = 12,
        OWS_EVT_LISTDELITEM = 13,
        OWS_EVT_LASTSINGLEEVT = 13,
        OWS_EVT_LISTALL = 14,
        OWS_EVT_LISTEND = 14,
        OWS_EVT_MAX = 14,
        OWS_EVT_INVALID = 15,
    }


    /// <summary>
    /// Attribute indices are split by type as in the comment enum: numeric 0 to 4, boolean 5, and
    /// string 6 to 12, with each span marked by MIN/MAX aliases.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL_IOWSEventSubscription_0004
    {
        OWSESA_MIN = 0,
        OWSESA_MINNUMERIC = 0,
        OWSESA_EVENTTYPE = 0,
        OWSESA_ACTIONTYPE = 1,
        OWSESA_LCID = 2,
        OWSESA_NOTIFTYPE = 3,
        OWSESA_CRITERIA = 4,
        OWSESA_MAXNUMERIC = 4,
        OWSESA_MINBOOLEAN = 5,
        OWSESA_RECURSIVE = 5,
        OWSESA_MAXBOOLEAN = 5,
        OWSESA_MINSTRING = 6,
        OWSESA_SCOPEURL = 6,
        OWSESA_EVTID = 7,
        OWSESA_OWNER = 8,
        OWSESA_SMTP = 9,
        OWSESA_SAVEDBY = 10,
        OWSESA_EVENTTIME = 11,
        OWSESA_TITLE = 12,
        OWSESA_MAXSTRING = 12,
        OWSESA_MAX = 12,
    }
    
    
    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL___MIDL_itf_owsclt_0000_0001
    {
        OWSPROP_MDSTORE = 0,
        OWSPROP_COMMSTORE = 1,
        OWSPROP_HWNDPARENT = 2,
        OWSPROP_USERNAME = 3,
        OWSPROP_PASSWORD = 4,
    }
    
    /// <summary>
    /// OWSEVTCOL_NONE shares 0 with OWSEVTCOL_MIN, so the named values after NONE run from 1 (URL)
    /// to 5 (EVTID).
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    public enum __MIDL___MIDL_itf_owsclt_0000_0002
    {
        OWSEVTCOL_MIN = 0,
        OWSEVTCOL_NONE = 0,
        OWSEVTCOL_URL = 1,
        OWSEVTCOL_URLFOLDER = 2,
        OWSEVTCOL_OWNER = 3,
        OWSEVTCOL_EMAIL = 4,
        OWSEVTCOL_EVTID = 5,
        OWSEVTCOL_MAX = 5,
    }
    
    /// <summary>
    /// Values line up with the event enum. Page created, modified, deleted, moved and anything are
    /// 0 to 4, like OWS_EVT_DOCCREATE to OWS_EVT_DOCALL. Discussion inserted, deleted and anything
    /// are 5 to 7, like OWS_EVT_CMTADD to OWS_EVT_CMTALL, and anything changes is 8, like
    /// OWS_EVT_ALL. Casting one enum to the other therefore lands on the matching name.
    /// </summary>
    public enum __MIDL___MIDL_itf_owsclt_0283_0001
    {
        oseNotifyWhenAnythingChanges = 8,
        oseNotifyWhenPageAnything = 4,
        oseNotifyWhenPageCreated = 0,
        oseNotifyWhenPageModified = 1,
        oseNotifyWhenPageDeleted = 2,
        oseNotifyWhenPageMoved = 3,
        oseNotifyWhenDiscussionAnything = 7,
        oseNotifyWhenDiscussionInserted = 5,
        oseNotifyWhenDiscussionDeleted = 6,
    }
    
    /// <summary>
    /// Values 0 to 2 equal OWS_JOBID_NOTIFY_IMMEDIATE, DAILY and WEEKLY.
    /// </summary>
    public enum __MIDL___MIDL_itf_owsclt_0283_0002
    {
        oseMailImmediately = 0,
        oseMailDaily = 1,
        oseMailWeekly = 2,
    }

    /// <summary>
    /// The signature copies _IOWSPostDataResponse.Response, so a handler receives the same status
    /// and BSTR body. ComVisible(false) keeps the delegate out of COM exposure.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    [ComVisible(false)]
    public delegate void _IOWSPostDataResponse_ResponseEventHandler([In()] int Status, [In()] [MarshalAs(UnmanagedType.BStr)] string Body);

    /// <summary>
    /// Sequential layout with Pack 4 mirrors a native record, so field order and types must not
    /// change. In a 64-bit process the first string pointer sits at offset 12, after three 4-byte
    /// fields, rather than at 16 where default alignment would place it.
    /// </summary>
    [StructLayoutAttribute(LayoutKind.Sequential, Pack = 4)]
    public struct _event_data
    {
        public uint dwEventType;
        public uint dwEventFlags;
        /// <summary>
        /// Marshalled as an HRESULT-style error code, which is a 32-bit value.
        /// </summary>
        [MarshalAs(System.Runtime.InteropServices.UnmanagedType.Error)]
        public int hrEvent;
        /// <summary>
        /// Each LPWStr field marshals as a pointer to a null-terminated UTF-16 string, and a null
        /// string becomes a null pointer.
        /// </summary>
        [MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)]
        public string wzSourceURI;
        [MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)]
        public string wzTargetURI;
        public uint dwSourceURIAttrib;
        public uint dwTargetURIAttrib;
        [MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)]
        public string wzSourcePath;
        [MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)]
        public string wzTargetPath;
        [MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)]
        public string wzTitle;
        [MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)]
        public string wzUser;
        [MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)]
        public string wzInstID;
    }


    /// <summary>
    /// Uses the same dispatch import pattern as _IOWSPostDataResponse, and DispIds 1 and 2 identify
    /// its two members.
    /// </summary>
    [TypeLibTypeAttribute(((short)4096))]
    [GuidAttribute("BDEADED8-C265-11D0-BCED-00A0C90AB50F")]
    [InterfaceTypeAttribute(((short)2))]
    [ComImport()]
    public interface _IOSEGlobalEvents
    {
        [DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SubscriptionAdd();

        /// <summary>
        /// The Discussions argument crosses as a COM interface pointer.
        /// </summary>
        [DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void DiscussionsEnumerate([In()] [MarshalAs(UnmanagedType.Interface)] Discussions pDiscussions);
    }

    /// <summary>
    /// Parameterless handler matching SubscriptionAdd.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    [ComVisible(false)]
    public delegate void _IOSEGlobalEvents_SubscriptionAddEventHandler();


    /// <summary>
    /// Handler matching DiscussionsEnumerate, with the same interface marshalling for its argument.
    /// </summary>
    [TypeLibTypeAttribute(((short)16))]
    [ComVisible(false)]
    public delegate void _IOSEGlobalEvents_DiscussionsEnumerateEventHandler([In()] [MarshalAs(UnmanagedType.Interface)] Discussions pDiscussions);
}
