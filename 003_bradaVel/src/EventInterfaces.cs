namespace bradaVel
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The quantity form's events: the user moves to another position, closes the form, gives
    /// the focus back to the caller's window, or saves the quantities (their sum, and whether the
    /// position is reckoned with quantities).
    /// </summary>
    [ComVisible(false)]
    public delegate void __bp_Massen_MassenChangePosEventHandler([In, Out] ref int lId, [In, Out] ref string sPosNr, [In, Out] ref bool bVorwaerts, [In, Out] ref bool bRueckwaerts);

    [ComVisible(false)]
    public delegate void __bp_Massen_MassenClosedEventHandler();

    [ComVisible(false)]
    public delegate void __bp_Massen_MassenFocusBackEventHandler([In, Out] ref int lHWND);

    [ComVisible(false)]
    public delegate void __bp_Massen_MassenSavedEventHandler([In, Out] ref double dMassenSumme, [In, Out] ref bool bMitMassen);

    /// <summary>
    /// The .NET events of the quantity form's source interface; a managed class implements them
    /// itself.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __bp_Massen_Event
    {
        event __bp_Massen_MassenChangePosEventHandler MassenChangePos;
        event __bp_Massen_MassenClosedEventHandler MassenClosed;
        event __bp_Massen_MassenFocusBackEventHandler MassenFocusBack;
        event __bp_Massen_MassenSavedEventHandler MassenSaved;
    }

    /// <summary>
    /// The transfer class's events; no caller handles one.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __cls_BimQtyDataTransfer_Event
    {
    }
}
