// Stand-in for bp_Post of the outside runtime component bp_Runtime, which passes messages between
// the suite's programs. PostSend raises PostReceive on every bp_Post that has a receiver attached:
// first those of its own process, then those of the other programs of the installation, one
// program after the other. A program with a receiver listens on a loopback port, named by a file
// in the installation's post folder (bp_Post beside the AldeTra.INI that the programs read); the
// sender hands the message to each port there and takes back what the receivers changed. A message
// from another program is raised on the thread that attached the receiver, through its message loop.
namespace bp_Runtime
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Net;
    using System.Net.Sockets;
    using System.Runtime.InteropServices;
    using System.Runtime.Serialization.Formatters.Binary;
    using System.Threading;
    using System.Threading.Tasks;
    using System.Windows.Forms;

    [ProgId("bp_Runtime.bp_Post")]
    public class bp_PostStandIn : bp_Post
    {
        /// <summary>
        /// The posts of this process that have a receiver attached, in the order they got it.
        /// </summary>
        private static readonly List<bp_PostStandIn> receivers = new List<bp_PostStandIn>();

        /// <summary>
        /// Messages of other programs waiting for the thread of their receiver.
        /// </summary>
        private static readonly List<Delivery> waiting = new List<Delivery>();

        /// <summary>
        /// Where this process takes the messages of other programs, once it has a receiver; and the
        /// files that name its port.
        /// </summary>
        private static TcpListener listener;
        private static readonly List<string> portFiles = new List<string>();

        private __bp_Post_PostReceiveEventHandler postReceive;
        private bool postReceiveOff;
        private Thread thread;
        private SynchronizationContext context;

        private class Delivery
        {
            public bp_PostStandIn Post;
            public object[] Args;
            public readonly ManualResetEvent Done = new ManualResetEvent(false);
        }

        public event __bp_Post_PostReceiveEventHandler PostReceive
        {
            add
            {
                lock (receivers)
                {
                    postReceive += value;
                    thread = Thread.CurrentThread;
                    context = SynchronizationContext.Current as WindowsFormsSynchronizationContext;
                    if (!receivers.Contains(this)) receivers.Add(this);
                    Listen();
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
            object[] args = { eSenderType, sSenderSubType, lSenderID, ReceiverType, sReceiverSubType, lReceiverID, eMessageType, lMessageID, bMessageToNetwork, sDB_Source, sDB_IDList, vTag, eCLIP_StorageArea, bSendback };
            bp_PostStandIn[] current;
            lock (receivers)
            {
                current = receivers.ToArray();
            }
            foreach (bp_PostStandIn receiver in current)
            {
                if (receiver.postReceiveOff || (bPostReceiveOff && receiver == this)) continue;
                receiver.Raise(args);
            }
            foreach (int port in OtherPrograms())
            {
                args = Exchange(port, args);
            }
            eSenderType = (enumPOST_SenderType)args[0]; sSenderSubType = (string)args[1]; lSenderID = (int)args[2];
            ReceiverType = (enumPOST_ReceiverType)args[3]; sReceiverSubType = (string)args[4]; lReceiverID = (int)args[5];
            eMessageType = (enumPOST_MessageType)args[6]; lMessageID = (int)args[7]; bMessageToNetwork = (bool)args[8];
            sDB_Source = (string)args[9]; sDB_IDList = (string)args[10]; vTag = args[11];
            eCLIP_StorageArea = (enumCLIP_StorageArea)args[12]; bSendback = (bool)args[13];
        }

        /// <summary>
        /// Raises PostReceive with the message's arguments and keeps what the receiver changed.
        /// </summary>
        private void Raise(object[] a)
        {
            var eSenderType = (enumPOST_SenderType)a[0]; var sSenderSubType = (string)a[1]; var lSenderID = (int)a[2];
            var ReceiverType = (enumPOST_ReceiverType)a[3]; var sReceiverSubType = (string)a[4]; var lReceiverID = (int)a[5];
            var eMessageType = (enumPOST_MessageType)a[6]; var lMessageID = (int)a[7]; var bMessageToNetwork = (bool)a[8];
            var sDB_Source = (string)a[9]; var sDB_IDList = (string)a[10]; var vTag = a[11];
            var eCLIP_StorageArea = (enumCLIP_StorageArea)a[12]; var bSendback = (bool)a[13];
            postReceive?.Invoke(ref eSenderType, ref sSenderSubType, ref lSenderID, ref ReceiverType, ref sReceiverSubType, ref lReceiverID, ref eMessageType, ref lMessageID, ref bMessageToNetwork, ref sDB_Source, ref sDB_IDList, ref vTag, ref eCLIP_StorageArea, ref bSendback);
            a[0] = eSenderType; a[1] = sSenderSubType; a[2] = lSenderID; a[3] = ReceiverType; a[4] = sReceiverSubType; a[5] = lReceiverID;
            a[6] = eMessageType; a[7] = lMessageID; a[8] = bMessageToNetwork; a[9] = sDB_Source; a[10] = sDB_IDList; a[11] = vTag;
            a[12] = eCLIP_StorageArea; a[13] = bSendback;
        }

        /// <summary>
        /// The installation's post folder: beside the AldeTra.INI that the programs read (the folder
        /// that ALDETRA_INI_DIR names, else the program's own, as the ini stand-in looks it up).
        /// </summary>
        private static string PostFolder()
        {
            string ini = Environment.GetEnvironmentVariable("ALDETRA_INI_DIR");
            return Path.Combine(string.IsNullOrEmpty(ini) ? AppDomain.CurrentDomain.BaseDirectory : ini, "bp_Post");
        }

        /// <summary>
        /// Listens for the messages of other programs (from the first receiver on) and names the port
        /// in the post folder of now; the file goes when the process ends.
        /// </summary>
        private static void Listen()
        {
            if (listener == null)
            {
                listener = new TcpListener(IPAddress.Loopback, 0);
                listener.Start();
                new Thread(Accept) { IsBackground = true, Name = "bp_Post" }.Start();
                EventHandler remove = (s, e) =>
                {
                    foreach (string file in portFiles)
                    {
                        try { File.Delete(file); } catch (IOException) { }
                    }
                };
                AppDomain.CurrentDomain.ProcessExit += remove;
                AppDomain.CurrentDomain.DomainUnload += remove;
            }
            string own = Path.Combine(PostFolder(), ((IPEndPoint)listener.LocalEndpoint).Port.ToString());
            if (File.Exists(own)) return;
            Directory.CreateDirectory(Path.GetDirectoryName(own));
            File.WriteAllText(own, System.Diagnostics.Process.GetCurrentProcess().Id.ToString());
            portFiles.Add(own);
        }

        /// <summary>
        /// The ports of the other programs that have a receiver, by the files of the post folder.
        /// </summary>
        private static List<int> OtherPrograms()
        {
            var ports = new List<int>();
            string folder = PostFolder();
            if (!Directory.Exists(folder)) return ports;
            int own = listener == null ? 0 : ((IPEndPoint)listener.LocalEndpoint).Port;
            foreach (string file in Directory.GetFiles(folder))
            {
                if (int.TryParse(Path.GetFileName(file), out int port) && port != own) ports.Add(port);
            }
            ports.Sort();
            return ports;
        }

        /// <summary>
        /// Hands the message to the program at the port and gives back the arguments as its receivers
        /// left them. Meanwhile this thread raises what other programs send to its own receivers, as
        /// a call between programs lets their messages in. A program that has ended loses its file;
        /// a message that cannot go (an argument that cannot be sent) stays as it is.
        /// </summary>
        private static object[] Exchange(int port, object[] args)
        {
            Task<object[]> exchange = Task.Run(() =>
            {
                using (var client = new TcpClient())
                {
                    client.Connect(IPAddress.Loopback, port);
                    var formatter = new BinaryFormatter();
                    formatter.Serialize(client.GetStream(), args);
                    return (object[])formatter.Deserialize(client.GetStream());
                }
            });
            try
            {
                while (!exchange.Wait(20)) RunWaiting();
                return exchange.Result;
            }
            catch (AggregateException failed)
            {
                if (failed.InnerException is SocketException) File.Delete(Path.Combine(PostFolder(), port.ToString()));
                return args;
            }
        }

        private static void Accept()
        {
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => Answer(client)) { IsBackground = true }.Start();
            }
        }

        /// <summary>
        /// A message of another program: raised on each receiver of this process that takes
        /// messages, and its arguments sent back.
        /// </summary>
        private static void Answer(TcpClient client)
        {
            using (client)
            {
                try
                {
                    var formatter = new BinaryFormatter();
                    var args = (object[])formatter.Deserialize(client.GetStream());
                    bp_PostStandIn[] current;
                    lock (receivers)
                    {
                        current = receivers.ToArray();
                    }
                    foreach (bp_PostStandIn receiver in current)
                    {
                        if (!receiver.postReceiveOff) receiver.RaiseOnItsThread(args);
                    }
                    formatter.Serialize(client.GetStream(), args);
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Raises the message on the receiver's thread through its message loop (or, waiting in a
        /// PostSend of its own, there). A receiver whose window is gone, or whose thread takes no
        /// message for half a minute, is left out; one without a WinForms thread gets it here.
        /// </summary>
        private void RaiseOnItsThread(object[] args)
        {
            var handlers = postReceive;
            if (handlers == null || Array.TrueForAll(handlers.GetInvocationList(), h => h.Target is Control window && window.IsDisposed)) return;
            if (context == null)
            {
                Raise(args);
                return;
            }
            var delivery = new Delivery { Post = this, Args = args };
            lock (waiting)
            {
                waiting.Add(delivery);
            }
            context.Post(state => RunWaiting(), null);
            DateTime until = DateTime.Now.AddSeconds(30);
            while (!delivery.Done.WaitOne(100))
            {
                if (thread.IsAlive && DateTime.Now < until) continue;
                lock (waiting)
                {
                    if (waiting.Remove(delivery)) return;
                }
            }
        }

        private static void RunWaiting()
        {
            while (true)
            {
                Delivery next;
                lock (waiting)
                {
                    next = waiting.Find(d => d.Post.thread == Thread.CurrentThread);
                    if (next == null) return;
                    waiting.Remove(next);
                }
                try
                {
                    next.Post.Raise(next.Args);
                }
                finally
                {
                    next.Done.Set();
                }
            }
        }
    }
}
