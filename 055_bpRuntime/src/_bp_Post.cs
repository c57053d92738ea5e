/*
 * Declares the hidden dual COM interface through which managed code reaches the posting component:
 * one boolean property, PostReceiveOff, and one send method, PostSend. The runtime forwards every
 * call to the COM object, so members must keep their declared order to match its vtable.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_Runtime
{
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("4647D949-9414-4763-A292-8A2096318E64")]
    [ComImport]
    public interface _bp_Post
    {
        /// <summary>
        /// The getter and setter share one DispId, so late-bound clients see a single
        /// PostReceiveOff property.
        /// </summary>
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        bool get_PostReceiveOff();

        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_PostReceiveOff([In, Out] ref bool p0);

        /// <summary>
        /// All fifteen parameters are ref and In/Out, so the COM side can write back into the
        /// caller's variables. Each is optional, and the three enum parameters default to their
        /// POST_ members. vTag travels as a VARIANT.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void PostSend([In, Out, Optional, DefaultParameterValue(enumPOST_SenderType.POST_SENDER)] ref enumPOST_SenderType eSenderType, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sSenderSubType, [In, Out, Optional] ref int lSenderID, [In, Out, Optional, DefaultParameterValue(enumPOST_ReceiverType.POST_RECEIVER)] ref enumPOST_ReceiverType ReceiverType, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sReceiverSubType, [In, Out, Optional] ref int lReceiverID, [In, Out, Optional, DefaultParameterValue(enumPOST_MessageType.POST_MESSAGE)] ref enumPOST_MessageType eMessageType, [In, Out, Optional] ref int lMessageID, [In, Out, Optional] ref bool bMessageToNetwork, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sDB_Source, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sDB_IDList, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object vTag, [In, Out, Optional] ref enumCLIP_StorageArea eCLIP_StorageArea, [In, Out, Optional] ref bool bSendback, [In, Out, Optional] ref bool bPostReceiveOff);
    }
}
