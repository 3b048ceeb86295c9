/*
 * Hidden dual interface (TypeLibType 4176 adds FHidden to FDispatchable and FDual) for browser UI
 * hooks. The host reports a loaded frame with its document as IDispatch, runs a command by integer
 * ID, or signals a click. The dispatch IDs run consecutively in declaration order.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADE5B-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4176)]
	[ComImport]
	public interface IOWSBrowserUI
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743808)]
		void OnFrameLoad([In] int Frame, [In][MarshalAs(UnmanagedType.IDispatch)] object Document);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743809)]
		void DoCommand(int CommandId);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743810)]
		void HandleClick();
	}
}
