/*
 * Wraps a COM border object whose Color, LineStyle and Weight are exposed as explicit get_ and
 * set_ method pairs. Each pair shares one DispId, so automation clients see a single property. The
 * runtime's COM interop implements every member.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace OWC
{
    [ComImport]
    [Guid("0FB45160-2DE7-11D1-B1CE-00A0C9056619")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface Border
    {
        /// <summary>
        /// The getters return a VARIANT as object, while the LineStyle and Weight setters take
        /// enums. A C# property needs one type, so these pairs stay as separate methods marked
        /// SpecialName.
        /// </summary>
        [DispId(1610743808)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object get_Color();

        /// <summary>
        /// Color is passed by reference as a VARIANT, so any VARIANT-compatible value can be handed
        /// over, and the component decides how to read it.
        /// </summary>
        [DispId(1610743808)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void set_Color([In, MarshalAs(UnmanagedType.Struct)] ref object Color);

        [DispId(1610743810)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object get_LineStyle();

        [DispId(1610743810)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void set_LineStyle([In] LineStyleEnum LineStyle);

        /// <summary>
        /// Parent comes back through IDispatch as a plain object, so using it needs a cast or late
        /// binding.
        /// </summary>
        [DispId(1610743812)]
        object Parent
        {
            [DispId(1610743812)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743813)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object get_Weight();

        [DispId(1610743813)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void set_Weight([In] LineWeightEnum LineWeight);
    }
}
