/*
 * Collection interface for discussions. It follows the same pattern as IOSEDiscussionServers:
 * enumeration through the COM new-enum ID, plus an Add method that returns the created item.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADED3-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4160)]
	[ComImport]
	public interface IOSEDiscussions : IEnumerable
	{
		/// <summary>
		/// The custom marshaler turns the COM IEnumVARIANT into an IEnumerator, so foreach over
		/// IOSEDiscussions walks the COM collection.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new IEnumerator GetEnumerator();

		/// <summary>
		/// Subject, Text and Bookmark are all optional, ref and In/Out. The caller may omit any of
		/// them, and the COM side may write back into those it receives.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Discussion Add([In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string Subject, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string Text, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string Bookmark);
	}
}
