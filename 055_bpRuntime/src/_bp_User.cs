/*
 * Declares the COM interface for the user component: three read/write properties (sUserName,
 * lUserId, sUserPasswort) plus SetUser. Accessors are interleaved rather than grouped by property,
 * and the runtime maps members to vtable slots by declaration order, so they must not be
 * regrouped.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_Runtime
{
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("7D1D791F-4E79-4FBF-A05E-4D6B1617C8B0")]
    [ComImport]
    public interface _bp_User
    {
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sUserName();

        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        int get_lUserId();

        /// <summary>
        /// All three arguments are ref and In/Out, so values changed by the COM side flow back to
        /// the caller; the bool is the COM method's return value.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool SetUser([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName, [In, Out] ref int lUserId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassw);

        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sUserPasswort();

        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_sUserPasswort([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_sUserName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// Setters take their value by ref to match the COM signature, so callers must pass a
        /// variable, not a literal.
        /// </summary>
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_lUserId([In, Out] ref int p0);
    }
}
