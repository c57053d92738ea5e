/*
 * Describes a COM interface with two BSTR string properties, two IDispatch object properties and
 * the ActualBimQtyData call. The DispId 0x60030001 on that call matches the one on
 * cls_BimQtyDataRefreshClass. Every member is InternalCall, so all values live in the native
 * object.
 */
namespace bradaVel
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Has no InterfaceType attribute, so vtable slots follow declaration order here as well.
    /// </summary>
    [ComImport, Guid("3A8514AF-4A03-4035-A9D8-8C5417DB852D"), TypeLibType((short) 0x10)]
    public interface cls_BimQtyDataRefresh___v0
    {
        [DispId(0x40030000)]
        string PrjName { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030000)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030000)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Grid and BIMDataCall are marshaled as IDispatch, so any object assigned must expose
        /// IDispatch, and values read back are COM objects.
        /// </summary>
        [DispId(0x40030001)]
        object Grid { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030001)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030001)] [param: In, MarshalAs(UnmanagedType.IDispatch)] set; }

        [DispId(0x40030002)]
        object BIMDataCall { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030002)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030002)] [param: In, MarshalAs(UnmanagedType.IDispatch)] set; }

        /// <summary>
        /// ARow is [In, Out] by reference, so the native side may change the caller's row variable.
        /// This method sits between properties, so its vtable slot comes after those of Grid and
        /// BIMDataCall.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        bool ActualBimQtyData([In, Out] ref int ARow);

        [DispId(0x40030003)]
        string Model { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030003)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40030003)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
    }
}
