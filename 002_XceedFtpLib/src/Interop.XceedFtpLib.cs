/*
 * Declares COM interfaces that the runtime binds to an unmanaged component: one attaches and
 * detaches an event sink by cookie, and the other exposes a collection of folder items that
 * managed code can enumerate.
 */
namespace XceedFtpLib
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("FF8DA185-3574-11D4-8068-0060082AE372"), TypeLibType(TypeLibTypeFlags.FOleAutomation)]
    public interface IXceedFtpAdviseEvents
    {
        /// <summary>
        /// The cookie returned in plCookie is the only handle for this sink, and the same value
        /// must be passed to Unadvise to detach it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Advise([In, MarshalAs(UnmanagedType.Interface)] IXceedFtpEvents piEvents, out int plCookie);
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Unadvise([In] int lCookie);
    }

    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), Guid("FF8DA181-3574-11D4-8068-0060082AE372")]
    public interface IXceedFtpFolderItems : IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard COM enumerator slot, and the custom marshaler wraps the
        /// returned IEnumVARIANT as an IEnumerator so that foreach works.
        /// </summary>
        [DispId(-4), TypeLibFunc(TypeLibFuncFlags.FRestricted | TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }
}
