/*
 * Exposes a creatable COM class that loads data from a BSTR, saves it, and fills caller-supplied
 * TSaveBimQtyItemsData records, and that also declares a COM event source.
 */
namespace bradaVel
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComSourceInterfaces takes a null-separated list of event interface names that ends in a
    /// double null. Here the list names a single interface, __cls_BimQtyDataTransfer.
    /// </summary>
    [ComImport, Guid("596ACD7E-D694-43C2-950D-3B04DC92A9C9"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("bradaVel.__cls_BimQtyDataTransfer\0\0")]
    public class cls_BimQtyDataTransferClass : _cls_BimQtyDataTransfer, cls_BimQtyDataTransfer, __cls_BimQtyDataTransfer_Event
    {
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool LoadBimDataFromXML([In, Out, MarshalAs(UnmanagedType.BStr)] ref string AData);
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SaveBimData();
        /// <summary>
        /// AData, the 16-bit ACounter and AText are all in/out by reference, so one call can fill
        /// the record, change the counter and return text. GetCommentData has the same shape.
        /// </summary>
        [DispId(0x60030018), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetCalcData([In, Out] ref TSaveBimQtyItemsData AData, [In, Out] ref short ACounter, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string AText);
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetCommentData([In, Out] ref TSaveBimQtyItemsData AData, [In, Out] ref short ACounter, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string AText);
    }
}
