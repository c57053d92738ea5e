namespace bp_Pro
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The project control's coclass interface. It carries the IID of the default interface
    /// _bp_Projekt; CoClass names the class that New creates, which here is the stand-in in
    /// stubs/bp_Pro, since the registered control is not to be had.
    /// </summary>
    [ComImport, Guid("987D5E1A-F5FE-473C-879B-B07B1A155904"), CoClass(typeof(bp_ProjektStandIn))]
    public interface bp_Projekt : _bp_Projekt, __bp_Projekt_Event
    {
    }

    /// <summary>
    /// The coclass interfaces of the headless project record and the general browser, as the
    /// type library names them; no caller in the suite creates them.
    /// </summary>
    [ComImport, Guid("5E61BA95-7BB6-4FEB-A4F1-1D7F14C5A961"), CoClass(typeof(cls_ProjektClass))]
    public interface cls_Projekt : _cls_Projekt
    {
    }

    public interface _clsAllgBrowser
    {
        [DispId(1610809344)]
        void CadPathFind([In, Out] ref int lProjektId, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProNr, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFormCaption);
    }

    public interface clsAllgBrowser : _clsAllgBrowser
    {
    }
}
