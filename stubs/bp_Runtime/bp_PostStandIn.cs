// Stand-in for bp_Post of the outside runtime component bp_Runtime, which passes messages between
// the suite's programs. This one works within one process: PostSend raises PostReceive on every
// bp_Post of the process that has a receiver attached.
namespace bp_Runtime
{
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    [ProgId("bp_Runtime.bp_Post")]
    public class bp_PostStandIn : bp_Post
    {
        /// <summary>
        /// The posts of this process that have a receiver attached, in the order they got it.
        /// </summary>
        private static readonly List<bp_PostStandIn> receivers = new List<bp_PostStandIn>();

        private __bp_Post_PostReceiveEventHandler postReceive;
        private bool postReceiveOff;

        public event __bp_Post_PostReceiveEventHandler PostReceive
        {
            add
            {
                lock (receivers)
                {
                    postReceive += value;
                    if (!receivers.Contains(this)) receivers.Add(this);
                }
            }
            remove
            {
                lock (receivers)
                {
                    postReceive -= value;
                    if (postReceive == null) receivers.Remove(this);
                }
            }
        }

        /// <summary>
        /// While set, this post receives no messages.
        /// </summary>
        public bool get_PostReceiveOff() => postReceiveOff;

        public void set_PostReceiveOff(ref bool p0)
        {
            postReceiveOff = p0;
        }

        /// <summary>
        /// Hands the message to every receiver in turn, each seeing what the one before may have
        /// changed; so a receiver answers by setting bSendback. With bPostReceiveOff this post's
        /// own receivers are left out. The defaults serve late-bound callers that omit arguments.
        /// </summary>
        public void PostSend([Optional, DefaultParameterValue(enumPOST_SenderType.POST_SENDER)] ref enumPOST_SenderType eSenderType, [Optional, DefaultParameterValue(null)] ref string sSenderSubType, [Optional, DefaultParameterValue(0)] ref int lSenderID, [Optional, DefaultParameterValue(enumPOST_ReceiverType.POST_RECEIVER)] ref enumPOST_ReceiverType ReceiverType, [Optional, DefaultParameterValue(null)] ref string sReceiverSubType, [Optional, DefaultParameterValue(0)] ref int lReceiverID, [Optional, DefaultParameterValue(enumPOST_MessageType.POST_MESSAGE)] ref enumPOST_MessageType eMessageType, [Optional, DefaultParameterValue(0)] ref int lMessageID, [Optional, DefaultParameterValue(false)] ref bool bMessageToNetwork, [Optional, DefaultParameterValue(null)] ref string sDB_Source, [Optional, DefaultParameterValue(null)] ref string sDB_IDList, [Optional] ref object vTag, [Optional, DefaultParameterValue(enumCLIP_StorageArea.BP_CLIP_STORAGE_ALL)] ref enumCLIP_StorageArea eCLIP_StorageArea, [Optional, DefaultParameterValue(false)] ref bool bSendback, [Optional, DefaultParameterValue(false)] ref bool bPostReceiveOff)
        {
            bp_PostStandIn[] current;
            lock (receivers)
            {
                current = receivers.ToArray();
            }
            foreach (bp_PostStandIn receiver in current)
            {
                if (receiver.postReceiveOff || (bPostReceiveOff && receiver == this)) continue;
                receiver.postReceive?.Invoke(ref eSenderType, ref sSenderSubType, ref lSenderID, ref ReceiverType, ref sReceiverSubType, ref lReceiverID, ref eMessageType, ref lMessageID, ref bMessageToNetwork, ref sDB_Source, ref sDB_IDList, ref vTag, ref eCLIP_StorageArea, ref bSendback);
            }
        }
    }
}
