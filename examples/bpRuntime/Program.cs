// Example host of 055_bpRuntime: two programs' receivers in one process exchange a bp_Post message
// and a bp_Clip entry, as the suite's programs do; creating the licence component is refused.
// Usage: bpRuntime.Example.exe
using System;
using System.Runtime.InteropServices;
using bp_Runtime;

namespace bpRuntime.Example
{
    /// <summary>
    /// A program that receives the messages addressed to its name.
    /// </summary>
    class Receiver
    {
        readonly string name;
        /// <summary>
        /// Each receiver owns its own bp_Post and subscribes to PostReceive in the constructor.
        /// </summary>
        public readonly bp_Post Post = new bp_Post();

        public Receiver(string name)
        {
            this.name = name;
            Post.PostReceive += PostReceive;
        }

        void PostReceive(ref enumPOST_SenderType eSenderType, ref string sSenderSubType, ref int lSenderID, ref enumPOST_ReceiverType eReceiverType, ref string sReceiverSubType, ref int lReceiverID, ref enumPOST_MessageType eMessageType, ref int lMessageID, ref bool bMessageToNetwork, ref string sDB_Source, ref string sDB_IDList, ref object vTag, ref enumCLIP_StorageArea eCLIP_StorageArea, ref bool bSendBack)
        {
            // The handler returns without answering when the message is addressed to another
            // sub-type. The comparison is exact, so "kostenplanung" and "ELEMENTENET" must be
            // spelled as sent.
            if (sReceiverSubType != name) return;
            Console.WriteLine(name + " received \"" + vTag + "\" from " + sSenderSubType);
            bp_Clip clip = new bp_Clip();
            // Reads the clip entry from the storage area named in the message; an empty result
            // means nothing is stored there.
            if (clip.GetData(ref eCLIP_StorageArea) != "") Console.WriteLine(name + " takes the clip entry of " + clip.sModul + ": " + clip.sTag);
            // Setting bSendBack to true is how the receiver tells the sender that the message was
            // taken.
            bSendBack = true;
        }
    }

    static class Program
    {
        static int Main()
        {
            var elementKatalog = new Receiver("ELEMENTENET");
            var kostenplanung = new Receiver("kostenplanung");

            bp_Clip clip = new bp_Clip();
            clip.sModul = "ELEMENTENET";
            clip.sTag = "4711;4712";
            // The clip entry is stored in Area_EDV before the post is sent, so the receiver finds
            // it when it reads that area.
            clip.SetData(enumCLIP_StorageArea.Area_EDV);

            bool answered = false;
            elementKatalog.Post.PostSend(enumPOST_SenderType.Modul, "ELEMENTENET", 0, enumPOST_ReceiverType.Modul, "kostenplanung", vTag: "TAKE_ELEMENTS", eCLIP_StorageArea: enumCLIP_StorageArea.Area_EDV, bSendback: ref answered);
            Console.WriteLine("kostenplanung answered: " + answered);

            // The flag is reset so the second report does not repeat the first answer.
            answered = false;
            kostenplanung.Post.PostSend(enumPOST_SenderType.Modul, "kostenplanung", 0, enumPOST_ReceiverType.Modul, "ELEMENTENET", vTag: "ELEMENTS_TAKEN", bSendback: ref answered);
            Console.WriteLine("ELEMENTENET answered: " + answered);

            // Creating the licence component is expected to fail with a COMException, which leads
            // to 0. If creation succeeds, the example returns 1.
            try
            {
                AldeTra_Lizenz licence = new AldeTra_Lizenz();
                Console.WriteLine("licence component created");
                return 1;
            }
            catch (COMException ex)
            {
                Console.WriteLine("licence component: " + ex.Message);
            }
            return 0;
        }
    }
}
