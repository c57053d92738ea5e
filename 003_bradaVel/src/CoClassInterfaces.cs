namespace bradaVel
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The quantity form's coclass interface that callers type with and create with New. Its
    /// members and IID are those of the newest interface generation, bp_Massen___v3; CoClass names
    /// the class that New creates, which here is the stand-in in stubs/bradaVel, since the
    /// registered component is not to be had.
    /// </summary>
    [ComImport, Guid("C1D5830A-998D-4C5B-B212-88342ADDEE7E"), CoClass(typeof(bp_MassenStandIn))]
    public interface bp_Massen : bp_Massen___v3, __bp_Massen_Event
    {
    }

    /// <summary>
    /// The interfaces of the two BIM quantity classes, with the members their coclasses declare;
    /// no caller in the suite uses them.
    /// </summary>
    public interface _cls_BimQtyDataRefresh
    {
        [DispId(0x60030001)]
        bool ActualBimQtyData([In, Out] ref int ARow);
    }

    public interface cls_BimQtyDataRefresh : _cls_BimQtyDataRefresh
    {
    }

    public interface _cls_BimQtyDataTransfer
    {
        [DispId(0x60030004)]
        bool LoadBimDataFromXML([In, Out, MarshalAs(UnmanagedType.BStr)] ref string AData);
        [DispId(0x60030005)]
        bool SaveBimData();
        [DispId(0x60030018)]
        bool GetCalcData([In, Out] ref TSaveBimQtyItemsData AData, [In, Out] ref short ACounter, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string AText);
        [DispId(0x60030019)]
        bool GetCommentData([In, Out] ref TSaveBimQtyItemsData AData, [In, Out] ref short ACounter, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string AText);
    }

    public interface cls_BimQtyDataTransfer : _cls_BimQtyDataTransfer, __cls_BimQtyDataTransfer_Event
    {
    }

    /// <summary>
    /// One BIM quantity item as the transfer class hands it out; its fields are not named by any
    /// caller in the suite.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct TSaveBimQtyItemsData
    {
    }
}
