/*
 * Declares a dual, dispatchable COM interface (TypeLibType 4160 is FDispatchable plus FDual) for
 * acting on one discussion. Commit, Delete, Close and Activate pass straight to the COM object
 * under dispatch IDs 12 to 15. Only Close takes an argument, a bool.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADED1-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4160)]
	[ComImport]
	public interface IOSEDiscussion
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(12)]
		void Commit();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(13)]
		void Delete();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(14)]
		void Close([In] bool EntireThread);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(15)]
		void Activate();
	}
}
