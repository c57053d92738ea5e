/*
 * Declares the hidden dual COM interface for the time-register component; its three members are
 * forwarded to the COM object in declared vtable order.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_Runtime
{
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("43719C7E-C7EE-4A58-AEB1-EA15A23CE771")]
    [ComImport]
    public interface _bp_Register
    {
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void TimeRegisterInput();

        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void TimeRegister();

        /// <summary>
        /// sValue is ref and In/Out, so the COM side can replace the caller's string.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool TimeRegisterSave([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sValue);
    }
}
