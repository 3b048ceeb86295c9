/*
 * Declares a read-only COM collection of PageField objects. Count, the default indexer and the
 * enumerator are implemented by the runtime's COM interop through the dual interface named by the
 * GUID.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace OWC
{
    [ComImport]
    [Guid("ED119C3A-C5CA-11D1-B145-00C04FB6DE33")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface AllPageFields : IEnumerable
    {
        [DispId(1)]
        int Count
        {
            [DispId(1)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get;
        }

        /// <summary>
        /// The Index VARIANT can carry a number or a string. Each read returns a new interface
        /// wrapper from the component.
        /// </summary>
        [DispId(0)]
        PageField this[[In, MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// This is the new-enum member, marshaled from IEnumVARIANT so that foreach works over the
        /// collection.
        /// </summary>
        [DispId(-4)]
        [return:
         MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof (EnumeratorToEnumVariantMarshaler))]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        new IEnumerator GetEnumerator();
    }
}
