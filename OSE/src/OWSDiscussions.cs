/*
 * Declares managed wrappers for COM classes that hold discussion comments, comment threads and
 * event subscriptions, along with the enums their attribute, status and store arguments use. Each
 * class is marked ComImport with a class GUID, so creating one with new makes the runtime
 * instantiate that COM class. Every extern method is forwarded to the COM object rather than
 * having a managed body. The collaboration class takes comment, callback and subscription objects
 * from the other classes as arguments and hands back comments and thread trees, so the four
 * classes are used together. A failing HRESULT from any of these calls surfaces as a COMException.
 */
namespace OSE
{
  using System;
  using System.Runtime.InteropServices;


  /// <summary>
  /// With ClassInterfaceType.None no class interface is generated, so these public members and the
  /// interface members below are two routes to one COM object. The methods with DispIds in the
  /// 0x6003 and 0x6004 ranges are the ones absent from the explicit IOWSCollaboration list further
  /// down.
  /// </summary>
  [ComImport]
  [Guid("BDEADEB8-C265-11D0-BCED-00A0C90AB50F")]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
  public class OWSClientCollaborationClass : IOWSCollaborationEx, OWSClientCollaboration, IOWSCollaboration
  {
    [DispId(0x60020000)]
    public virtual extern void Init([In, MarshalAs(UnmanagedType.BStr)] string Name, [In] int Reserved);
    [DispId(0x60020001)]
    public virtual extern int GetCapability([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback pCallback, [In] int CapRequest);
    /// <summary>
    /// The returned thread is a tree: its children are read through GetSubThreadCount and
    /// GetSubThread on the thread class below.
    /// </summary>
    [return: MarshalAs(UnmanagedType.Interface)]
    [DispId(0x60020002)]
    public virtual extern OWSClientCommentThread EnumThreadsFromUrl([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [MarshalAs(UnmanagedType.BStr), In] string URL);
    /// <summary>
    /// The URL string crosses as a BSTR and the comment as a COM interface pointer; Edit, Remove
    /// and the Close and Activate methods later on take the same callback, URL and comment triple.
    /// </summary>
    [DispId(0x60020003)]
    public virtual extern void AddComment([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [MarshalAs(UnmanagedType.BStr), In] string URL, [MarshalAs(UnmanagedType.Interface), In] OWSClientComment Comment);
    [DispId(0x60020004)]
    public virtual extern void EditComment([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In, MarshalAs(UnmanagedType.BStr)] string URL, [MarshalAs(UnmanagedType.Interface), In] OWSClientComment Comment);
    [DispId(0x60020005)]
    public virtual extern void RemoveComment([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In, MarshalAs(UnmanagedType.BStr)] string URL, [MarshalAs(UnmanagedType.Interface), In] OWSClientComment Comment);
    [return: MarshalAs(UnmanagedType.Interface)]
    [DispId(0x60020006)]
    public virtual extern OWSClientComment GetComment([In] int lId);
    [DispId(0x60020007)]
    public virtual extern void Subscribe([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback pCallback, [In, MarshalAs(UnmanagedType.IDispatch)] object pdispServer, [In, MarshalAs(UnmanagedType.IDispatch)] object pdispRequest, [In, MarshalAs(UnmanagedType.Interface)] OWSClientEventSubscription pSubscription);
    /// <summary>
    /// The result arrives as a VARIANT, so the boxed managed type depends on which OWSPROPERTY is
    /// requested, and callers must cast accordingly.
    /// </summary>
    [return: MarshalAs(UnmanagedType.Struct)]
    [DispId(0x60020008)]
    public virtual extern object GetProperty([In, ComAliasName("OSE.OWSPROPERTY")] OWSPROPERTY owsProp);
    /// <summary>
    /// varIn is converted to a VARIANT, so the managed type passed decides the variant type the COM
    /// side receives.
    /// </summary>
    [DispId(0x60020009)]
    public virtual extern void SetProperty([In, ComAliasName("OSE.OWSPROPERTY")] OWSPROPERTY owsProp, [MarshalAs(UnmanagedType.Struct), In] object varIn);
    [DispId(0x6002000a)]
    public virtual extern void InitMiscApis([In] int pMiscApis);

    [DispId(0x60030000)]
    public virtual extern void MigrateDiscussionStore([In, MarshalAs(UnmanagedType.BStr)] string StoreName, [In] bool fMirror);
    /// <summary>
    /// The count is unsigned, so a negative number of days cannot be passed.
    /// </summary>
    [DispId(0x60030001)]
    public virtual extern void ExpireDiscussions([In] uint days);
    [DispId(0x60040002)]
    public virtual extern void CloseComment([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In, MarshalAs(UnmanagedType.BStr)] string URL, [MarshalAs(UnmanagedType.Interface), In] OWSClientComment Comment);
    [DispId(0x60040003)]
    public virtual extern void CloseThread([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [MarshalAs(UnmanagedType.BStr), In] string URL, [MarshalAs(UnmanagedType.Interface), In] OWSClientComment Comment);
    [DispId(0x60040004)]
    public virtual extern void ActivateComment([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In, MarshalAs(UnmanagedType.BStr)] string URL, [MarshalAs(UnmanagedType.Interface), In] OWSClientComment Comment);

    /// <summary>
    /// These explicit implementations let calls made through an IOWSCollaboration reference reach
    /// the COM object, and they repeat the marshaling of the public methods above so both paths
    /// pass arguments the same way.
    /// </summary>
    extern void OSE.IOWSCollaboration.Init([In, MarshalAs(UnmanagedType.BStr)] string Name, [In] int Reserved);
    extern int OSE.IOWSCollaboration.GetCapability([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback pCallback, [In] int CapRequest);
    [return: MarshalAs(UnmanagedType.Interface)]
    extern OWSClientCommentThread OSE.IOWSCollaboration.EnumThreadsFromUrl([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [MarshalAs(UnmanagedType.BStr), In] string URL);
    extern void OSE.IOWSCollaboration.AddComment([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [MarshalAs(UnmanagedType.BStr), In] string URL, [MarshalAs(UnmanagedType.Interface), In] OWSClientComment Comment);
    extern void OSE.IOWSCollaboration.EditComment([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [MarshalAs(UnmanagedType.BStr), In] string URL, [In, MarshalAs(UnmanagedType.Interface)] OWSClientComment Comment);
    extern void OSE.IOWSCollaboration.RemoveComment([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In, MarshalAs(UnmanagedType.BStr)] string URL, [MarshalAs(UnmanagedType.Interface), In] OWSClientComment Comment);
    [return: MarshalAs(UnmanagedType.Interface)]
    extern OWSClientComment OSE.IOWSCollaboration.GetComment([In] int lId);
    extern void OSE.IOWSCollaboration.Subscribe([In, MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback pCallback, [In, MarshalAs(UnmanagedType.IDispatch)] object pdispServer, [In, MarshalAs(UnmanagedType.IDispatch)] object pdispRequest, [MarshalAs(UnmanagedType.Interface), In] OWSClientEventSubscription pSubscription);
    [return: MarshalAs(UnmanagedType.Struct)]
    extern object OSE.IOWSCollaboration.GetProperty([ComAliasName("OSE.OWSPROPERTY"), In] OWSPROPERTY owsProp);
    extern void OSE.IOWSCollaboration.SetProperty([ComAliasName("OSE.OWSPROPERTY"), In] OWSPROPERTY owsProp, [MarshalAs(UnmanagedType.Struct), In] object varIn);
    extern void OSE.IOWSCollaboration.InitMiscApis([In] int pMiscApis);
  }

  /// <summary>
  /// Comment object passed to the collaboration methods; its fields are read and written by
  /// OWSCOMMENTATTRIB key rather than through typed properties.
  /// </summary>
  [ComImport]
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("BDEADE42-C265-11D0-BCED-00A0C90AB50F")]
  [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
  public class OWSClientCommentClass : IOWSComment, OWSClientComment
  {
    /// <summary>
    /// TypeLibFunc 0x40 is the hidden flag, so type library browsers do not list this accessor or
    /// GetAttribute. The value is a VARIANT whose expected type follows the ranges marked in
    /// OWSCOMMENTATTRIB.
    /// </summary>
    [TypeLibFunc(0x40), DispId(0x60020014)]
    public virtual extern void SetAttribute([ComAliasName("OSE.OWSCOMMENTATTRIB"), In] OWSCOMMENTATTRIB owsca, [MarshalAs(UnmanagedType.Struct), In] object attrib);
    [DispId(0x60020015), TypeLibFunc(0x40)]
    [return: MarshalAs(UnmanagedType.Struct)]
    public virtual extern object GetAttribute([ComAliasName("OSE.OWSCOMMENTATTRIB"), In] OWSCOMMENTATTRIB owsca);
    [DispId(0x60020016)]
    public virtual extern void Reset();
    [DispId(0x60020017)]
    public virtual extern void LoadFromStream([MarshalAs(UnmanagedType.Interface), In] ISequentialStream Stream);
    [DispId(0x60020018)]
    public virtual extern void SaveToStream([MarshalAs(UnmanagedType.Interface), In] ISequentialStream Stream);
    /// <summary>
    /// Returns the copy through the OWSClientComment interface, not as an OWSClientCommentClass.
    /// </summary>
    [DispId(0x60020019)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern OWSClientComment Clone();
  }

  /// <summary>
  /// Node of a comment thread tree; AddSubThread attaches a child, and GetSubThreadCount with
  /// GetSubThread walk the children by index.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("BDEADE40-C265-11D0-BCED-00A0C90AB50F")]
  [ComImport]
  [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
  public class OWSClientCommentThreadClass : IOWSCommentThread, OWSClientCommentThread
  {
    [DispId(0x60020002)]
    public virtual extern void AddSubThread([MarshalAs(UnmanagedType.Interface), In] OWSClientCommentThread Thread);
    [DispId(0x60020003)]
    public virtual extern int GetSubThreadCount();
    [DispId(0x60020004)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern OWSClientCommentThread GetSubThread([In] int Index);
    /// <summary>
    /// The supplied formatter decides how the thread is rendered, and the text comes back as a BSTR
    /// converted to a managed string.
    /// </summary>
    [DispId(0x60020005)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern string GetString([MarshalAs(UnmanagedType.Interface), In] IOWSThreadFormatter Formatter);
    [DispId(0x60020006)]
    public virtual extern void LoadFromStream([MarshalAs(UnmanagedType.Interface), In] ISequentialStream Stream);
    [DispId(0x60020007)]
    public virtual extern void SaveToStream([In, MarshalAs(UnmanagedType.Interface)] ISequentialStream Stream);
  }
  
  /// <summary>
  /// Subscription object handed to the collaboration Subscribe method; its SetAttribute is reached
  /// through DispId 13, unlike the 0x6002 numbering of its other members.
  /// </summary>
  [Guid("BDEADE3E-C265-11D0-BCED-00A0C90AB50F")]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
  [ComImport]
  public class OWSClientEventSubscriptionClass : IOWSEventSubscription, OWSClientEventSubscription
  {
    [DispId(0x60020000)]
    public virtual extern void Reset();
    [DispId(13)]
    public virtual extern void SetAttribute([ComAliasName("OSE.OWSEVENTSUBATTRIB")] OWSEVENTSUBATTRIB owsesa, [MarshalAs(UnmanagedType.Struct)] object varValue);
    [DispId(0x60020018)]
    public virtual extern void LoadFromStream([MarshalAs(UnmanagedType.Interface), In] ISequentialStream Stream);
    [DispId(0x60020019)]
    public virtual extern void SaveToStream([MarshalAs(UnmanagedType.Interface), In] ISequentialStream Stream);
  }
  
  /// <summary>
  /// Several names share values because the MIN and MAX members mark kinds of attributes rather
  /// than attributes themselves. Numeric keys run from 0 to 1 (ID, PARENTID), the short key is 6
  /// only (STATUS), and string keys run from 9 to 15 (COMMENTID through COMMENT). Values 2 to 5, 7
  /// and 8 have no name.
  /// </summary>
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public enum OWSCOMMENTATTRIB
  {
    OWSCA_PARENTID = 1,
    OWSCA_MAX = 15,
    OWSCA_MIN = 0,
    OWSCA_AUTHOR = 11,
    OWSCA_BOOKMARK = 10,
    /// <summary>
    /// COMMENT equals both MAX and MAXSTRING, so it is the last key of the whole enum.
    /// </summary>
    OWSCA_COMMENT = 15,
    OWSCA_COMMENTID = 9,
    OWSCA_ID = 0,
    OWSCA_LOGINNAME = 12,
    OWSCA_MAXNUMERIC = 1,
    OWSCA_MAXSHORT = 6,
    OWSCA_MAXSTRING = 15,
    OWSCA_MINNUMERIC = 0,
    OWSCA_MINSHORT = 6,
    OWSCA_MINSTRING = 9,
    OWSCA_STATUS = 6,
    OWSCA_SUBJECT = 13,
    OWSCA_TIMESTAMP = 14
  }

  /// <summary>
  /// Apart from LIVE at 0, each member is a distinct bit (1, 2, 4, 8, 0x20), so values can be OR-ed
  /// together; 0x10 is unused. The enum lacks [Flags], so a combined value such as 3 prints as a
  /// number rather than as member names.
  /// </summary>
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public enum OWSCOMMENTSTATUS
  {
    OWSCS_ACTIVE = 8,
    OWSCS_CLOSED = 2,
    OWSCS_DELETED = 1,
    OWSCS_DOCINREVIEW = 0x20,
    OWSCS_LIVE = 0,
    OWSCS_THREADCLOSED = 4
  }

  /// <summary>
  /// NONE is 0, which is also the value of a default-initialised OWSCOMMENTSTORETYPE.
  /// </summary>
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public enum OWSCOMMENTSTORETYPE
  {
    OWSCST_MAPI = 2,
    OWSCST_NNTP = 1,
    OWSCST_NONE = 0
  }
}
