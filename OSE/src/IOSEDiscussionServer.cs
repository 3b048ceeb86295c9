/*
 * Dual COM interface for a single discussion server entry. It offers Delete (DispId 4) and
 * SetAsDefault (DispId 5), and both forward to the COM object without arguments or results.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADED5-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4160)]
	[ComImport]
	public interface IOSEDiscussionServer
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(4)]
		void Delete();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(5)]
		void SetAsDefault();
	}
}
