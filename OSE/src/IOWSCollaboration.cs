/*
 * Hidden dual interface for collaboration operations against URLs. Most calls take an
 * IOWSCollaborationCallback, through which the COM side reports binding start, progress, data and
 * completion. Init takes a name and a reserved integer. Comments are listed, added, edited,
 * removed or fetched by id, and properties are read and written through OWSPROPERTY keys with
 * VARIANT values.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADE59-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4176)]
	[ComImport]
	public interface IOWSCollaboration
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743808)]
		void Init([In][MarshalAs(UnmanagedType.BStr)] string Name, [In] int Reserved);

		/// <summary>
		/// The capability request is an integer code and the answer comes back as an integer. The
		/// callback is passed along with it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743809)]
		int GetCapability([In][MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback pCallback, [In] int CapRequest);

		/// <summary>
		/// Returns the thread object for the URL. Progress and data for the request go to the
		/// supplied callback.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743810)]
		[return: MarshalAs(UnmanagedType.Interface)]
		OWSClientCommentThread EnumThreadsFromUrl([In][MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In][MarshalAs(UnmanagedType.BStr)] string URL);

		/// <summary>
		/// AddComment, EditComment and RemoveComment share one shape: callback, target URL, and the
		/// comment object being acted on.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743811)]
		void AddComment([In][MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In][MarshalAs(UnmanagedType.BStr)] string URL, [In][MarshalAs(UnmanagedType.Interface)] OWSClientComment Comment);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743812)]
		void EditComment([In][MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In][MarshalAs(UnmanagedType.BStr)] string URL, [In][MarshalAs(UnmanagedType.Interface)] OWSClientComment Comment);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743813)]
		void RemoveComment([In][MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback Callback, [In][MarshalAs(UnmanagedType.BStr)] string URL, [In][MarshalAs(UnmanagedType.Interface)] OWSClientComment Comment);

		/// <summary>
		/// Fetches a single comment by its integer id; no callback is involved.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743814)]
		[return: MarshalAs(UnmanagedType.Interface)]
		OWSClientComment GetComment([In] int lId);

		/// <summary>
		/// The server and request are passed as IDispatch, so any automation object can be
		/// supplied. The subscription itself is passed as a typed interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743815)]
		void Subscribe([In][MarshalAs(UnmanagedType.Interface)] IOWSCollaborationCallback pCallback, [In][MarshalAs(UnmanagedType.IDispatch)] object pdispServer, [In][MarshalAs(UnmanagedType.IDispatch)] object pdispRequest, [In][MarshalAs(UnmanagedType.Interface)] OWSClientEventSubscription pSubscription);

		/// <summary>
		/// GetProperty and SetProperty form a pair keyed by the same OWSPROPERTY value. Both carry
		/// their value as a VARIANT mapped to object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743816)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetProperty([In][ComAliasName("OSE.OWSPROPERTY")] OWSPROPERTY owsProp);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743817)]
		void SetProperty([In][ComAliasName("OSE.OWSPROPERTY")] OWSPROPERTY owsProp, [In][MarshalAs(UnmanagedType.Struct)] object varIn);

		/// <summary>
		/// The argument is marshaled as a plain 32-bit int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743818)]
		void InitMiscApis([In] int pMiscApis);
	}
}
