/*
 * Collection interface for discussion servers. Code can enumerate it with foreach through the
 * wrapped COM enumerator, or call Add to create an entry from a friendly name and a server
 * address.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADED6-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4160)]
	[ComImport]
	public interface IOSEDiscussionServers : IEnumerable
	{
		/// <summary>
		/// DispId -4 is the standard COM new-enum ID. The custom marshaler wraps the returned
		/// IEnumVARIANT as an IEnumerator, and new hides IEnumerable's method so foreach binds
		/// here.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new IEnumerator GetEnumerator();

		/// <summary>
		/// Both strings are ref In/Out BSTRs, so the COM side may overwrite the caller's variables.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		DiscussionServer Add([In][Out][MarshalAs(UnmanagedType.BStr)] ref string FriendlyName, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string ServerAddress);
	}
}
