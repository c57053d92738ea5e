/*
 * Wraps a creatable COM class that implements _bp_Clip and bp_Clip. Every member is extern, so the
 * runtime forwards each call to the COM object instead of running managed code. Clear takes an
 * enumCLIP_DeleteArea, while SetData and GetData take an enumCLIP_StorageArea, so the two enums
 * cannot be swapped.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_Runtime
{
    /// <summary>
    /// ComImport with FCanCreate lets managed code write new bp_ClipClass() to create the COM
    /// object named by the Guid; ClassInterfaceType.None means only the listed interfaces are
    /// exposed.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("906C44C5-BA49-4F78-A069-B14B2E02DE1C")]
    [ClassInterface(ClassInterfaceType.None)]
    public class bp_ClipClass : _bp_Clip, bp_Clip
    {
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear([In, Out] ref enumCLIP_DeleteArea eStorageArea);

        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PlainText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText);

        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetData([In, Out] ref enumCLIP_StorageArea eStorageArea);

        /// <summary>
        /// The enum is passed by ref, so the COM side may change it; the string result comes back
        /// as a BSTR.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetData([In, Out] ref enumCLIP_StorageArea eStorageArea);

        /// <summary>
        /// sIDList is ref and In/Out, so the caller's string can be changed by the call that
        /// returns the count.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetIDCount([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sIDList);

        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsPlainTextLikeClipboard();

        /// <summary>
        /// These properties carry no DispId attribute here; both accessors marshal strings as BSTR
        /// in each direction.
        /// </summary>
        public virtual extern string sModul { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        public virtual extern string sTag { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        public virtual extern string sFile { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        public virtual extern string sIDList { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        public virtual extern enumCLIP_Action eAction { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
    }
}
