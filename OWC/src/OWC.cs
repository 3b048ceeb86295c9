/*
 * Declares COM interop types for a component's type library: a Protection interface whose boolean
 * properties are read and written through the runtime's COM bridge, and a ProviderType enumeration
 * of integer codes. Neither type holds managed state, and every property access on Protection is
 * forwarded to the underlying COM object.
 */
namespace OWC
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid must match the interface identifier the COM object exposes, or casting a COM object
    /// to this interface fails.
    /// </summary>
    [ComImport, TypeLibType((short) 4160), Guid("D7846FF1-91CE-11D1-9DE4-00600893B542")]
    public interface Protection
    {
        /// <summary>
        /// Getter and setter share one DispId, and late-bound callers tell them apart by the
        /// property-get versus property-put invoke kind, so changing the id breaks both.
        /// </summary>
        [DispId(0x60020000)]
        bool Enabled { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(0x60020002)]
        bool AllowSizingAllRows { [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(0x60020004)]
        bool AllowSizingAllColumns { [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(0x60020006)]
        bool AllowInsertingRows { [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(0x60020008)]
        bool AllowInsertingColumns { [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(0x6002000a)]
        bool AllowDeletingRows { [DispId(0x6002000a), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x6002000a), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(0x6002000c)]
        bool AllowDeletingColumns { [DispId(0x6002000c), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x6002000c), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(0x6002000e)]
        bool AllowSorting { [DispId(0x6002000e), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x6002000e), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(0x60020010)]
        bool AllowFiltering { [DispId(0x60020010), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x60020010), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
    }

    [Guid("FCAE29F0-C9BD-11D1-8F0F-00600893B533")]
    public enum ProviderType
    {
        /// <summary>
        /// The numeric values, not the member order, are what cross the COM boundary, so
        /// renumbering changes meaning.
        /// </summary>
        providerTypeRelational = 2,
        providerTypeMultidimensional = 3,
        providerTypeUnknown = 1
    }
}
