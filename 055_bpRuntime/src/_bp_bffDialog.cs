/*
 * Declares a hidden dual COM interface with one parameterless method, StartDDDialog, which the
 * runtime forwards to the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_Runtime
{
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("7ECCECDE-80C6-4307-8A35-415155F137EC")]
    [ComImport]
    public interface _bp_bffDialog
    {
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StartDDDialog();
    }
}
