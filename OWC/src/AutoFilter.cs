/*
 * Wraps a COM autofilter object. Apply runs the filter, while Filters and Range hand back the
 * related interface objects from the component.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace OWC
{
    [ComImport]
    [Guid("C0846D11-D402-11D1-823A-0060083316C7")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface AutoFilter
    {
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Apply();

        /// <summary>
        /// The getter returns an interface pointer wrapped for .NET, and every read is a round trip
        /// into the component.
        /// </summary>
        [DispId(1610743809)]
        Filters Filters
        {
            [DispId(1610743809)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743810)]
        Range Range
        {
            [DispId(1610743810)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }
    }
}
