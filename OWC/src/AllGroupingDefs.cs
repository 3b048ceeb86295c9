/*
 * Declares a read-only COM collection of GroupingDef objects, bound by the GUID to the component's
 * dual interface, so every member is a call into COM. Count and the indexer read the collection,
 * and GetEnumerator lets foreach walk it.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;
using System.Runtime.CompilerServices;

namespace OWC
{
    [ComImport]
    [Guid("924ECD80-CB3C-11D1-BAF1-00C04FAC6863")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface AllGroupingDefs : IEnumerable
    {
        [DispId(1)]
        int Count
        {
            [DispId(1)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get;
        }

        /// <summary>
        /// DispId 0 makes this the default member. Index travels as a VARIANT, so a number or a
        /// string can be passed, and the component interprets it.
        /// </summary>
        [DispId(0)]
        GroupingDef this[[In, MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// DispId -4 is the automation new-enum member. The custom marshaler wraps the returned
        /// IEnumVARIANT as an IEnumerator.
        /// </summary>
        [DispId(-4)]
        [return:
         MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof (EnumeratorToEnumVariantMarshaler))]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        new IEnumerator GetEnumerator();
    }
}
