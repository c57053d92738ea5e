/*
 * Declares handler delegates for the error, rename, save and summary events, and the .NET event
 * interface listing all twelve events of the project control's source interface. The event
 * provider implements that interface explicitly, passing each add and remove to its add_ or
 * remove_ method of the same name. Every handler parameter is ref, so a value a handler writes
 * reaches whoever raised the event.
 */
namespace bp_Pro
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Every handler on a multicast event receives the same ref variable, so when one handler
    /// replaces oErr, the next handler and the raiser see the replacement.
    /// </summary>
    [ComVisible(false)]
    public delegate void __bp_Projekt_oErrEventHandler([In, Out] ref object oErr);

    [ComVisible(false)]
    public delegate void __bp_Projekt_ErrorLoadEventHandler([In, Out] ref object oErr);

    [ComVisible(false)]
    public delegate void __bp_Projekt_ErrorSaveEventHandler([In, Out] ref object oErr);

    [ComVisible(false)]
    public delegate void __bp_Projekt_ElementRenamedEventHandler([In, Out] ref string sTyp, [In, Out] ref string sKuerzelAlt, [In, Out] ref string sKuerzelNeu);

    /// <summary>
    /// The eight parameters follow the order of ProjektSaved in __bp_Projekt, because the COM
    /// arguments arrive by position, not by name.
    /// </summary>
    [ComVisible(false)]
    public delegate void __bp_Projekt_ProjektSavedEventHandler([In, Out] ref int lId, [In, Out] ref string sProNr, [In, Out] ref string sProBez, [In, Out] ref bool bNeu, [In, Out] ref bool bNrChanged, [In, Out] ref bool bBezChanged, [In, Out] ref bool bGroesseChanged, [In, Out] ref string sD);

    [ComVisible(false)]
    public delegate void __bp_Projekt_SumGliederungEventHandler([In, Out] ref string sSumArt);

    /// <summary>
    /// The .NET events of the project control's source interface. On a COM object the event
    /// provider connects a handler through the connection point; a managed class implements the
    /// events itself.
    /// </summary>
    [ComEventInterface(typeof(__bp_Projekt), typeof(__bp_Projekt_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __bp_Projekt_Event
    {
        /// <summary>
        /// Each event has the name and signature of the __bp_Projekt member it stands for;
        /// ComEventInterface ties this interface to that source interface and to the provider
        /// class.
        /// </summary>
        event __bp_Projekt_oErrEventHandler oErr;
        event __bp_Projekt_KeyPressEventHandler KeyPress;
        event __bp_Projekt_MouseDownEventHandler MouseDown;
        event __bp_Projekt_MouseMoveEventHandler MouseMove;
        event __bp_Projekt_MouseUpEventHandler MouseUp;
        event __bp_Projekt_ChangeEventHandler Change;
        event __bp_Projekt_ErrorLoadEventHandler ErrorLoad;
        event __bp_Projekt_ErrorSaveEventHandler ErrorSave;
        event __bp_Projekt_ProjektNrUpdateEventHandler ProjektNrUpdate;
        event __bp_Projekt_ElementRenamedEventHandler ElementRenamed;
        event __bp_Projekt_ProjektSavedEventHandler ProjektSaved;
        event __bp_Projekt_SumGliederungEventHandler SumGliederung;
    }

    internal sealed partial class __bp_Projekt_EventProvider
    {
        /// <summary>
        /// Explicit implementations, so these events are reachable only through a
        /// __bp_Projekt_Event reference; each accessor passes the handler unchanged to the matching
        /// add_ or remove_ method.
        /// </summary>
        event __bp_Projekt_oErrEventHandler __bp_Projekt_Event.oErr { add { add_oErr(value); } remove { remove_oErr(value); } }
        event __bp_Projekt_KeyPressEventHandler __bp_Projekt_Event.KeyPress { add { add_KeyPress(value); } remove { remove_KeyPress(value); } }
        event __bp_Projekt_MouseDownEventHandler __bp_Projekt_Event.MouseDown { add { add_MouseDown(value); } remove { remove_MouseDown(value); } }
        event __bp_Projekt_MouseMoveEventHandler __bp_Projekt_Event.MouseMove { add { add_MouseMove(value); } remove { remove_MouseMove(value); } }
        event __bp_Projekt_MouseUpEventHandler __bp_Projekt_Event.MouseUp { add { add_MouseUp(value); } remove { remove_MouseUp(value); } }
        event __bp_Projekt_ChangeEventHandler __bp_Projekt_Event.Change { add { add_Change(value); } remove { remove_Change(value); } }
        event __bp_Projekt_ErrorLoadEventHandler __bp_Projekt_Event.ErrorLoad { add { add_ErrorLoad(value); } remove { remove_ErrorLoad(value); } }
        event __bp_Projekt_ErrorSaveEventHandler __bp_Projekt_Event.ErrorSave { add { add_ErrorSave(value); } remove { remove_ErrorSave(value); } }
        /// <summary>
        /// ProjektNrUpdate is the only event whose handler takes no arguments.
        /// </summary>
        event __bp_Projekt_ProjektNrUpdateEventHandler __bp_Projekt_Event.ProjektNrUpdate { add { add_ProjektNrUpdate(value); } remove { remove_ProjektNrUpdate(value); } }
        event __bp_Projekt_ElementRenamedEventHandler __bp_Projekt_Event.ElementRenamed { add { add_ElementRenamed(value); } remove { remove_ElementRenamed(value); } }
        event __bp_Projekt_ProjektSavedEventHandler __bp_Projekt_Event.ProjektSaved { add { add_ProjektSaved(value); } remove { remove_ProjektSaved(value); } }
        /// <summary>
        /// sSumArt is passed by ref, so a handler may hand a changed text back to the raiser.
        /// </summary>
        event __bp_Projekt_SumGliederungEventHandler __bp_Projekt_Event.SumGliederung { add { add_SumGliederung(value); } remove { remove_SumGliederung(value); } }
    }
}
