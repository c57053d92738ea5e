/*
 * Wraps a creatable COM class that implements _bp_Fehler and bp_Fehler, with every member
 * forwarded to the COM object. EMI and EMW return a VBA.VbMsgBoxResult that callers can branch on,
 * while ErrorMsg returns nothing.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_Runtime
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("B8800ECE-FD96-4261-ADFF-7EBDFEB170D7")]
    [ClassInterface(ClassInterfaceType.None)]
    public class bp_FehlerClass : _bp_Fehler, bp_Fehler
    {
        /// <summary>
        /// oErr is ref and passed as an IDispatch pointer; sMsgText and sMsgTitel are in-only and
        /// optional, so nothing written to them comes back.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern VBA.VbMsgBoxResult EMI([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oErr, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgText, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgTitel);

        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern VBA.VbMsgBoxResult EMW([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oErr, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgText, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgTitel);

        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ErrorMsg([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oErr, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgText, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgTitel);

        /// <summary>
        /// The getter and setter share a DispId and form the NoVisibleNextMsg property; the setter
        /// takes its value by ref.
        /// </summary>
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern bool get_NoVisibleNextMsg();

        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern void set_NoVisibleNextMsg([In, Out] ref bool p0);
    }
}
