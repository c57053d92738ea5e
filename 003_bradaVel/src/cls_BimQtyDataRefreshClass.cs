/*
 * Exposes a creatable COM class whose one visible method, ActualBimQtyData, passes a row number by
 * reference to the native implementation.
 */
namespace bradaVel
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("0C82FE9B-CBE4-41E6-B11F-504B792359AB")]
    public class cls_BimQtyDataRefreshClass : _cls_BimQtyDataRefresh, cls_BimQtyDataRefresh
    {
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool ActualBimQtyData([In, Out] ref int ARow);
    }
}
