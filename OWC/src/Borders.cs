/*
 * Wraps a COM collection of Border objects that also carries the same Color, LineStyle and Weight
 * get_ and set_ pairs as a single border. Count, the default indexer and the enumerator give
 * access to the individual Border items. All calls go through the dual interface named by the
 * GUID.
 */
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace OWC
{
    [ComImport]
    [Guid("1F40F4D0-2DE7-11D1-B1CE-00A0C9056619")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface Borders : IEnumerable
    {
        /// <summary>
        /// Getters return VARIANTs while the setters take enums, which is why these stay as paired
        /// methods rather than properties. Both methods of a pair share one DispId.
        /// </summary>
        [DispId(1610743808)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object get_Color();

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

        /// <summary>
        /// The count is read from the component on every access, so values cached across changes to
        /// the object can go stale.
        /// </summary>
        [DispId(1610743815)]
        int Count
        {
            [DispId(1610743815)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// DispId 0 marks the default member. Index is a VARIANT, and the returned item is an
        /// interface wrapper over one Border.
        /// </summary>
        [DispId(0)]
        Border this[[In, MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// TypeLibFunc(1) carries the restricted flag for the new-enum member. The custom marshaler
        /// turns the IEnumVARIANT into an IEnumerator for foreach.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [return:
         MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof (EnumeratorToEnumVariantMarshaler))]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        new IEnumerator GetEnumerator();
    }
}
