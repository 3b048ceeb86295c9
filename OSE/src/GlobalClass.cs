/*
 * Exposes a COM coclass to .NET code: creating a GlobalClass instantiates the COM object
 * identified by the Guid, and every extern member forwards through the runtime to that object,
 * since none has a managed body. The three methods either register a subscription for a file or
 * folder URL or open a discussions collection for a URL. The eleven events relay notifications
 * from the COM source interface named in ComSourceInterfaces. The methods repeat IOSEGlobal's
 * signatures and dispatch IDs 1 to 3, so a call through the class or through the interface reaches
 * the same COM method.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	/// <summary>
	/// TypeLibType 11 combines FAppObject, FCanCreate and FPreDeclId. ComSourceInterfaces takes a
	/// null-separated list of source interface names, which is why the name ends in null
	/// characters.
	/// </summary>
	[ComImport]
	[Guid("BDEADEDE-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(11)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("OSE._IOSEGlobalEvents\0\0")]
	public class GlobalClass : IOSEGlobal, Global, _IOSEGlobalEvents_Event
	{
		/// <summary>
		/// TypeLibFunc 64 is FHidden. NotifyWhen, MailFrequency and MatchAuthorExactly are ref and
		/// In/Out, so the COM side may write new values back into the caller's variables. If they
		/// are omitted they default to oseNotifyWhenDiscussionAnything, oseMailImmediately and
		/// false. The result comes back as a VARIANT mapped to object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1)]
		[TypeLibFunc(64)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object AddOfficeServerSubscription([Optional][In][MarshalAs(UnmanagedType.BStr)] string FileURL, [Optional][In][MarshalAs(UnmanagedType.BStr)] string FolderURL, [Out][Optional][DefaultParameterValue(OSENotifyWhen.oseNotifyWhenDiscussionAnything)][In][ComAliasName("OSE.OSENotifyWhen")] ref OSENotifyWhen NotifyWhen, [Optional][In][MarshalAs(UnmanagedType.BStr)] string MailTo, [Out][Optional][DefaultParameterValue(OSEMailFrequency.oseMailImmediately)][In][ComAliasName("OSE.OSEMailFrequency")] ref OSEMailFrequency MailFrequency, [Optional][In][MarshalAs(UnmanagedType.BStr)] string FilterOnAuthor, [Out][Optional][DefaultParameterValue(false)][In] ref bool MatchAuthorExactly);

		/// <summary>
		/// Takes the same arguments and defaults as AddOfficeServerSubscription, but passes them by
		/// value, so nothing is written back and there is no result.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(2)]
		public virtual extern void AddSubscription([Optional][In][MarshalAs(UnmanagedType.BStr)] string FileURL, [Optional][In][MarshalAs(UnmanagedType.BStr)] string FolderURL, [Optional][In][DefaultParameterValue(OSENotifyWhen.oseNotifyWhenDiscussionAnything)][ComAliasName("OSE.OSENotifyWhen")] OSENotifyWhen NotifyWhen, [Optional][In][MarshalAs(UnmanagedType.BStr)] string MailTo, [Optional][In][DefaultParameterValue(OSEMailFrequency.oseMailImmediately)][ComAliasName("OSE.OSEMailFrequency")] OSEMailFrequency MailFrequency, [Optional][In][MarshalAs(UnmanagedType.BStr)] string FilterOnAuthor, [Optional][In][DefaultParameterValue(false)] bool MatchAuthorExactly);

		/// <summary>
		/// The URL is required and marshaled as a BSTR. The result arrives as a COM interface
		/// pointer typed as Discussions.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Discussions OpenDiscussions([In][MarshalAs(UnmanagedType.BStr)] string URL);

		/// <summary>
		/// The events are extern as well. Handlers added here are attached to the COM source
		/// interface, so they run when the COM object raises the matching notification. Adding or
		/// removing a handler goes through the runtime, not through managed fields.
		/// </summary>
		public virtual extern event _IOSEGlobalEvents_DiscussionAddedEventHandler DiscussionAdded;

		public virtual extern event _IOSEGlobalEvents_DiscussionChangeEventHandler DiscussionChange;

		public virtual extern event _IOSEGlobalEvents_DiscussionDeleteEventHandler DiscussionDelete;

		public virtual extern event _IOSEGlobalEvents_ResponseAddedEventHandler ResponseAdded;

		public virtual extern event _IOSEGlobalEvents_ResponseChangeEventHandler ResponseChange;

		public virtual extern event _IOSEGlobalEvents_ResponseCommittedEventHandler ResponseCommitted;

		public virtual extern event _IOSEGlobalEvents_ResponseDeleteEventHandler ResponseDelete;

		public virtual extern event _IOSEGlobalEvents_ResponseNavigateEventHandler ResponseNavigate;

		public virtual extern event _IOSEGlobalEvents_ServerAddedEventHandler ServerAdded;

		public virtual extern event _IOSEGlobalEvents_ServerChangeEventHandler ServerChange;

		public virtual extern event _IOSEGlobalEvents_ServerDeleteEventHandler ServerDelete;
	}
}
