/*
 * Interface form of the global object's three methods. GlobalClass implements it with identical
 * signatures and dispatch IDs, so code can hold either type. Calls are dispatched to the COM
 * object over a dual interface (TypeLibType 4160 is FDispatchable plus FDual).
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADED7-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4160)]
	[ComImport]
	public interface IOSEGlobal
	{
		/// <summary>
		/// Hidden from type-library browsers (TypeLibFunc 64). Three parameters are ref In/Out with
		/// defaults oseNotifyWhenDiscussionAnything, oseMailImmediately and false, so values the
		/// COM side changes come back to the caller. The result is a VARIANT surfaced as object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1)]
		[TypeLibFunc(64)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object AddOfficeServerSubscription([Optional][In][MarshalAs(UnmanagedType.BStr)] string FileURL, [Optional][In][MarshalAs(UnmanagedType.BStr)] string FolderURL, [Out][Optional][DefaultParameterValue(OSENotifyWhen.oseNotifyWhenDiscussionAnything)][In][ComAliasName("OSE.OSENotifyWhen")] ref OSENotifyWhen NotifyWhen, [Optional][In][MarshalAs(UnmanagedType.BStr)] string MailTo, [Out][Optional][DefaultParameterValue(OSEMailFrequency.oseMailImmediately)][In][ComAliasName("OSE.OSEMailFrequency")] ref OSEMailFrequency MailFrequency, [Optional][In][MarshalAs(UnmanagedType.BStr)] string FilterOnAuthor, [Out][Optional][DefaultParameterValue(false)][In] ref bool MatchAuthorExactly);

		/// <summary>
		/// Takes the same parameters and defaults as the method above, but passes everything by
		/// value and returns nothing.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(2)]
		void AddSubscription([Optional][In][MarshalAs(UnmanagedType.BStr)] string FileURL, [Optional][In][MarshalAs(UnmanagedType.BStr)] string FolderURL, [Optional][In][DefaultParameterValue(OSENotifyWhen.oseNotifyWhenDiscussionAnything)][ComAliasName("OSE.OSENotifyWhen")] OSENotifyWhen NotifyWhen, [Optional][In][MarshalAs(UnmanagedType.BStr)] string MailTo, [Optional][In][DefaultParameterValue(OSEMailFrequency.oseMailImmediately)][ComAliasName("OSE.OSEMailFrequency")] OSEMailFrequency MailFrequency, [Optional][In][MarshalAs(UnmanagedType.BStr)] string FilterOnAuthor, [Optional][In][DefaultParameterValue(false)] bool MatchAuthorExactly);

		/// <summary>
		/// Requires a URL and returns the discussions collection for it as a COM interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Discussions OpenDiscussions([In][MarshalAs(UnmanagedType.BStr)] string URL);
	}
}
