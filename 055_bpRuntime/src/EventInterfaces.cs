/*
 * Declares the managed side of COM events for the runtime: a dispatch source interface whose
 * PostReceive callback passes fourteen arguments by reference, a delegate with the same parameter
 * list, and three event interfaces that each pair a source interface with an event provider class.
 * A subscriber attaches a handler through one of these event interfaces. The explicit event
 * implementations at the end route each add or remove to the provider's own add_ and remove_
 * methods. The delegate's parameter order and types must match PostReceive one for one.
 */
namespace bp_Runtime
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Outgoing event interface of bp_Post. PostReceive hands every argument of PostSend but the
    /// last to each receiver, by reference, so a receiver's answer (bSendback) flows back.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("E5DF6C09-B010-453F-82A0-576CE1BD2F73")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __bp_Post
    {
        /// <summary>
        /// DispId 1 is the number the event source fires by, so renumbering it stops delivery to
        /// handlers. MsgData is marshaled as a VARIANT (UnmanagedType.Struct on object), so it can
        /// hold any automation value, while the four strings travel as BSTRs.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void PostReceive([In, Out] ref enumPOST_SenderType SenderType_in, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string SenderKey_in, [In, Out] ref int SenderNr_in, [In, Out] ref enumPOST_ReceiverType ReceiverType_in, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Receiver_in, [In, Out] ref int ReceiverNr_in, [In, Out] ref enumPOST_MessageType MessageType_in, [In, Out] ref int MessageID_in, [In, Out] ref bool bAcknowledgeRequested_in, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MsgBezeichner_in, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MsgString_in, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object MsgData_in, [In, Out] ref enumCLIP_StorageArea MsgDataStorgerArea_in, [In, Out] ref bool Add2MessageQueue_in);
    }

    /// <summary>
    /// Hidden from COM and used only by managed subscribers. It carries no MarshalAs attributes;
    /// the marshaling for each argument is declared on __bp_Post.PostReceive instead, so a type
    /// change there must be repeated here.
    /// </summary>
    [ComVisible(false)]
    public delegate void __bp_Post_PostReceiveEventHandler([In, Out] ref enumPOST_SenderType SenderType_in, [In, Out] ref string SenderKey_in, [In, Out] ref int SenderNr_in, [In, Out] ref enumPOST_ReceiverType ReceiverType_in, [In, Out] ref string Receiver_in, [In, Out] ref int ReceiverNr_in, [In, Out] ref enumPOST_MessageType MessageType_in, [In, Out] ref int MessageID_in, [In, Out] ref bool bAcknowledgeRequested_in, [In, Out] ref string MsgBezeichner_in, [In, Out] ref string MsgString_in, [In, Out] ref object MsgData_in, [In, Out] ref enumCLIP_StorageArea MsgDataStorgerArea_in, [In, Out] ref bool Add2MessageQueue_in);

    /// <summary>
    /// The .NET events of the three source interfaces. On a COM object the event provider named
    /// here connects a handler through the connection point; a managed class implements the event
    /// itself.
    /// </summary>
    [ComEventInterface(typeof(__bp_LS), typeof(__bp_LS_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface __bp_LS_Event
    {
        event __bp_LS_ErrorEventEventHandler ErrorEvent;
    }

    [ComEventInterface(typeof(__bp_Post), typeof(__bp_Post_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface __bp_Post_Event
    {
        event __bp_Post_PostReceiveEventHandler PostReceive;
    }

    [ComEventInterface(typeof(__bp_Meter), typeof(__bp_Meter_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface __bp_Meter_Event
    {
        event __bp_Meter_AbbruchEventHandler Abbruch;
    }

    internal sealed partial class __bp_LS_EventProvider
    {
        /// <summary>
        /// This is an explicit implementation, so the event can only be reached through
        /// __bp_LS_Event. Both accessors pass the delegate unchanged to add_ErrorEvent and
        /// remove_ErrorEvent of this partial class.
        /// </summary>
        event __bp_LS_ErrorEventEventHandler __bp_LS_Event.ErrorEvent
        {
            add { add_ErrorEvent(value); }
            remove { remove_ErrorEvent(value); }
        }
    }

    internal sealed partial class __bp_Post_EventProvider
    {
        /// <summary>
        /// This follows the same forwarding pattern, through add_PostReceive and
        /// remove_PostReceive.
        /// </summary>
        event __bp_Post_PostReceiveEventHandler __bp_Post_Event.PostReceive
        {
            add { add_PostReceive(value); }
            remove { remove_PostReceive(value); }
        }
    }

    internal sealed partial class __bp_Meter_EventProvider
    {
        /// <summary>
        /// This follows the same forwarding pattern, through add_Abbruch and remove_Abbruch.
        /// </summary>
        event __bp_Meter_AbbruchEventHandler __bp_Meter_Event.Abbruch
        {
            add { add_Abbruch(value); }
            remove { remove_Abbruch(value); }
        }
    }
}
