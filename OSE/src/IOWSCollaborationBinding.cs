/*
 * Hidden dual interface with a single Abort call. IOWSCollaborationCallback.OnStartBinding hands
 * an object of this type to the callback.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OSE
{
	[Guid("BDEADE60-C265-11D0-BCED-00A0C90AB50F")]
	[TypeLibType(4176)]
	[ComImport]
	public interface IOWSCollaborationBinding
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610743808)]
		void Abort();
	}
}
