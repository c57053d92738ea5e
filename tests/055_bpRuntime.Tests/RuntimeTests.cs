/*
 * Tests the runtime's message post, clip storage and licence classes. Receiver is a PostReceive
 * handler that records its arguments and can reply by writing to its ref parameters. The post
 * tests show delivery across separate bp_Post instances in one program, and across application
 * domains onto the receiver's UI thread, with the answer flowing back to the sender. The clip test
 * shows that stored entries outlive the instance that wrote them. The licence test shows what the
 * classes report when the licence server refuses.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using bp_Runtime;
using Xunit;

namespace bpRuntime.Tests
{
    public class RuntimeTests
    {
        /// <summary>
        /// Keeps the last call's arguments and thread. The test sets Reply and Answer to decide
        /// what goes back to the sender.
        /// </summary>
        class Receiver
        {
            public int Calls;
            public string Sender, Receiving;
            public enumPOST_MessageType MessageType;
            public object Tag, Reply;
            public bool Answer;
            public Thread Thread;

            public void PostReceive(ref enumPOST_SenderType eSenderType, ref string sSenderSubType, ref int lSenderID, ref enumPOST_ReceiverType eReceiverType, ref string sReceiverSubType, ref int lReceiverID, ref enumPOST_MessageType eMessageType, ref int lMessageID, ref bool bMessageToNetwork, ref string sDB_Source, ref string sDB_IDList, ref object vTag, ref enumCLIP_StorageArea eCLIP_StorageArea, ref bool bSendBack)
            {
                Calls++;
                Sender = sSenderSubType;
                Receiving = sReceiverSubType;
                MessageType = eMessageType;
                Tag = vTag;
                Thread = Thread.CurrentThread;
                // vTag and bSendBack are ref parameters, so assigning them is how a receiver sends
                // its answer.
                if (Reply != null) vTag = Reply;
                bSendBack = Answer;
            }
        }

        [Fact]
        public void PostDeliversToEveryRegisteredReceiverWithItsArgumentsAndTakesTheAnswerBack()
        {
            var listening = new Receiver { Answer = true };
            var gone = new Receiver();
            bp_Post receiverPost = new bp_Post();
            receiverPost.PostReceive += listening.PostReceive;
            bp_Post gonePost = new bp_Post();
            gonePost.PostReceive += gone.PostReceive;
            // This receiver unsubscribes again and must get no call.
            gonePost.PostReceive -= gone.PostReceive;

            bool answered = false;
            bp_Post sender = new bp_Post();
            // The sender and the receivers are separate bp_Post instances, yet delivery reaches
            // them. answered is true only because listening set bSendBack.
            sender.PostSend(enumPOST_SenderType.Modul, "bpkogrpcrea", 0, enumPOST_ReceiverType.Modul, "kostenplanung", eMessageType: enumPOST_MessageType.Config_Changing, vTag: "kgnew", bSendback: ref answered);

            Assert.Equal(1, listening.Calls);
            Assert.Equal("bpkogrpcrea", listening.Sender);
            Assert.Equal("kostenplanung", listening.Receiving);
            Assert.Equal(enumPOST_MessageType.Config_Changing, listening.MessageType);
            Assert.Equal("kgnew", listening.Tag);
            Assert.True(answered);
            Assert.Equal(0, gone.Calls);
            // Because delivery crosses instances, a handler left subscribed would also receive
            // posts from later tests.
            receiverPost.PostReceive -= listening.PostReceive;
        }

        /// <summary>
        /// The address manager's answer to the text editor, sent from another program of the
        /// installation (here a second application domain, with receivers and port of its own).
        /// </summary>
        static void SendFromAnotherProgram()
        {
            bool answered = false;
            object tag = "ADRESSEN.BP3DB";
            // tag is passed by ref so the receiver's Reply replaces it.
            new bp_Post().PostSend(enumPOST_SenderType.ClassPost, "ADRESSEN", 0, enumPOST_ReceiverType.Client, "bp_AddressWrapper", vTag: ref tag, bSendback: ref answered);
            // The result is stored in this domain's data so the test can read it with GetData.
            AppDomain.CurrentDomain.SetData("answer", answered + " " + tag);
        }

        [Fact]
        public void PostReachesTheReceiversOfAnotherProgramOnTheirUIThreadAndTakesTheirAnswerBack()
        {
            // Reusing the current setup information lets the new domain load the same assemblies.
            AppDomain program = AppDomain.CreateDomain("AdressManager", null, AppDomain.CurrentDomain.SetupInformation);
            var editor = new Receiver { Answer = true, Reply = "inserted" };
            bp_Post post = null;
            var window = new Form();
            // The post is created and subscribed on the UI thread, while the form loads.
            window.Load += (s, e) =>
            {
                post = new bp_Post();
                post.PostReceive += editor.PostReceive;
            };
            // The send runs on a worker thread so the UI message loop stays free to run the
            // handler. DoCallBack returns only after the post has returned.
            window.Shown += (s, e) => new Thread(() =>
            {
                program.DoCallBack(SendFromAnotherProgram);
                // Closing through BeginInvoke runs on the UI thread and ends Application.Run.
                window.BeginInvoke((Action)window.Close);
            }).Start();
            Application.Run(window);
            post.PostReceive -= editor.PostReceive;

            Assert.Equal(1, editor.Calls);
            Assert.Equal("ADRESSEN", editor.Sender);
            Assert.Equal("ADRESSEN.BP3DB", editor.Tag);
            // The handler ran on the test thread, which ran the window's message loop.
            Assert.Same(Thread.CurrentThread, editor.Thread);
            // "True inserted" means the sender saw bSendBack as true and got the receiver's Reply
            // back as its tag.
            Assert.Equal("True inserted", program.GetData("answer"));
            AppDomain.Unload(program);
        }

        [Fact]
        public void ClipKeepsTheEntryOfEachStorageAreaUntilThatAreaIsCleared()
        {
            bp_Clip writer = new bp_Clip();
            // Clearing every area first keeps entries left by earlier runs out of the assertions.
            writer.Clear(enumCLIP_DeleteArea.Area_All);
            writer.sModul = "ELEMENTENET";
            writer.sTag = "guid-1";
            writer.eAction = enumCLIP_Action.CLIP_ACT_Copy;
            // SetData stores the current field values in the given area, so the fields are changed
            // between the two calls.
            writer.SetData(enumCLIP_StorageArea.Area_EDV);
            writer.sModul = "LBS";
            writer.sFile = "lv.db";
            writer.sIDList = "7";
            writer.SetData(enumCLIP_StorageArea.CLIP_ClipTable);

            // A fresh instance reads the entries, so they do not belong to the writer instance.
            bp_Clip reader = new bp_Clip();
            // Reading CLIP_SYS returns what was stored in Area_EDV, and BothDBs returns the
            // CLIP_ClipTable entry. GetData also loads sTag, eAction, sFile and sIDList into the
            // reader.
            Assert.Equal("ELEMENTENET", reader.GetData(enumCLIP_StorageArea.CLIP_SYS));
            Assert.Equal("guid-1", reader.sTag);
            Assert.Equal(enumCLIP_Action.CLIP_ACT_Copy, reader.eAction);
            Assert.Equal("LBS", reader.GetData(enumCLIP_StorageArea.BothDBs));
            Assert.Equal("lv.db", reader.sFile);
            Assert.Equal("7", reader.sIDList);

            // Clearing CLIP_ClipTable empties that area and the reader's sFile, but Area_EDV keeps
            // its entry.
            reader.Clear(enumCLIP_DeleteArea.CLIP_ClipTable);
            Assert.Equal("", reader.GetData(enumCLIP_StorageArea.CLIP_ClipTable));
            Assert.Equal("", reader.sFile);
            Assert.Equal("ELEMENTENET", reader.GetData(enumCLIP_StorageArea.Area_EDV));
        }

        [Fact]
        public void LicenceServerRefuses()
        {
            // The constructor throws a COMException carrying this message.
            var refused = Assert.Throws<COMException>(() => new AldeTra_Lizenz());
            Assert.Equal("licence server refuses", refused.Message);
            // After the refusal, EndApplication is true and the customer code is empty.
            Assert.True(new bp_Register().EndApplication);
            Assert.Equal("", new bp_LS().CorporateData_Customer.sCode);
        }
    }
}
