/*
 * Callback interface that code implements and passes into IOWSCollaboration calls. The COM side
 * calls OnStartBinding with a binding object, then OnProgress and OnDataAvailable, and finally
 * OnStopBinding. GetBindInfo returns an int to the caller.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADE5F-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4176)]
	[ComImport]
	public interface IOWSCollaborationCallback
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743808)]
		int GetBindInfo();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743809)]
		void OnProgress([In] int StatusCode, [In] int Data);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743810)]
		void OnStartBinding([In][MarshalAs(UnmanagedType.Interface)] IOWSCollaborationBinding Binding);

		/// <summary>
		/// The kind of data delivered is tagged by owscd, and the payload arrives as a VARIANT
		/// mapped to object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743811)]
		void OnDataAvailable([In][ComAliasName("OSE.OWSCALLBACKDATA")] OWSCALLBACKDATA owscd, [In][MarshalAs(UnmanagedType.Struct)] object Data);

		/// <summary>
		/// hr is passed as a plain 32-bit int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743812)]
		void OnStopBinding([In] int hr);
	}
}
