// Stand-in for the ZENNOMEX viewer, an outside IFC viewer program that cannot be had here. It renders
// nothing and has no window: it speaks the viewer's side of the TCP protocol that 034 uses.
// Started with /replyport=N, it listens on a free port of this machine, dials back to N and logs in
// with <login replyport="its port"/>; then it reads the commands (<P3_CMD>...</P3_CMD>, one after the
// other) from the host's connection and answers each on the reply connection: OpenDocument reads
// the objects (GlobalId, entity type, name) of an IFC file, GetObjectList and GetObjectData list them,
// GetHandleWindow3D gives its process id as the handle of its 3D view, CloseApplication ends it;
// every other command (window placing, selection, view commands) is remembered and acknowledged.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml.Linq;

namespace ZENNOMEXViewer
{
    public static class Viewer
    {
        /// <summary>The objects of the open document by GlobalId: entity type and name.</summary>
        private static readonly Dictionary<string, string[]> Objects = new Dictionary<string, string[]>();
        private static readonly List<string> Selection = new List<string>();
        private static NetworkStream reply;

        public static int Main(string[] args)
        {
            string replyPort = args.Select(a => Regex.Match(a, @"^/replyport=(\d+)$", RegexOptions.IgnoreCase))
                .Where(m => m.Success).Select(m => m.Groups[1].Value).FirstOrDefault();
            if (replyPort == null)
            {
                Console.Error.WriteLine("usage: ZENNOMEXViewer.exe /replyport=<port>");
                return 1;
            }
            TcpListener commands = new TcpListener(IPAddress.Loopback, 0);
            commands.Start();
            TcpClient back = new TcpClient();
            back.NoDelay = true;
            // The host may still be opening its port.
            for (int attempt = 1; !back.Connected; attempt++)
            {
                try
                {
                    back.Connect(IPAddress.Loopback, int.Parse(replyPort));
                }
                catch (SocketException)
                {
                    if (attempt == 50) throw;
                    Thread.Sleep(100);
                }
            }
            reply = back.GetStream();
            Send(new XElement("login", new XAttribute("replyport", ((IPEndPoint)commands.LocalEndpoint).Port)));
            // The host reads the login and the next message one by one.
            Thread.Sleep(200);
            Send(new XElement("replyOk", "login"));

            using (TcpClient host = commands.AcceptTcpClient())
            {
                NetworkStream stream = host.GetStream();
                StringBuilder received = new StringBuilder();
                byte[] buffer = new byte[4096];
                int count;
                while ((count = stream.Read(buffer, 0, buffer.Length)) > 0)
                {
                    received.Append(Encoding.UTF8.GetString(buffer, 0, count));
                    int end;
                    while ((end = received.ToString().IndexOf("</P3_CMD>", StringComparison.Ordinal)) >= 0)
                    {
                        string message = received.ToString(0, end + "</P3_CMD>".Length);
                        received.Remove(0, message.Length);
                        if (!Handle(XElement.Parse(message).Elements().First())) return 0;
                    }
                }
            }
            return 0;
        }

        /// <summary>Sends one message wrapped in P3_CMD, in ASCII as the host reads it.</summary>
        private static void Send(params object[] content)
        {
            byte[] data = Encoding.ASCII.GetBytes(new XElement("P3_CMD", content).ToString(SaveOptions.DisableFormatting));
            reply.Write(data, 0, data.Length);
            reply.Flush();
        }

        /// <summary>Answers one command; false after CloseApplication.</summary>
        private static bool Handle(XElement command)
        {
            string name = command.Name.LocalName;
            switch (name)
            {
                case "OpenDocument":
                    if (!Open((string)command.Attribute("file")))
                    {
                        Send(new XElement("replyError", name));
                        return true;
                    }
                    break;
                case "GetObjectList":
                    Send(Objects.Select(o => ObjectElement("Object", o.Key)).ToArray());
                    return true;
                case "GetObjectData":
                    Send(command.Elements("ObjectId").Select(id => id.Value.Trim()).Where(Objects.ContainsKey)
                        .Select(id => ObjectElement("ObjectData", id)).ToArray());
                    return true;
                case "GetHandleWindow3D":
                    string handle = System.Diagnostics.Process.GetCurrentProcess().Id.ToString("x");
                    Send(new XElement("Handle", new XAttribute("hWnd", handle), handle));
                    return true;
                case "SetSelection":
                case "SetDisplayObjects":
                    Selection.Clear();
                    Selection.AddRange(command.Elements("ObjectId").Select(id => id.Value.Trim()).Where(Objects.ContainsKey));
                    break;
            }
            Send(new XElement("replyOk", name));
            return name != "CloseApplication";
        }

        private static XElement ObjectElement(string name, string guid)
        {
            return new XElement(name, new XAttribute("guid", guid), new XAttribute("type", Objects[guid][0]),
                new XAttribute("name", Objects[guid][1]), new XAttribute("selected", Selection.Contains(guid) ? "1" : "0"));
        }

        /// <summary>The entity types whose mixed case an IFC file (upper case) does not keep.</summary>
        private static readonly string[] TypeNames = { "IfcProject", "IfcSite", "IfcBuilding", "IfcBuildingStorey", "IfcSpace",
            "IfcWall", "IfcWallStandardCase", "IfcSlab", "IfcRoof", "IfcDoor", "IfcWindow", "IfcColumn", "IfcBeam", "IfcStair",
            "IfcRailing", "IfcCovering", "IfcOpeningElement", "IfcGrid", "IfcAnnotation", "IfcFurnishingElement", "IfcBuildingElementProxy" };

        /// <summary>Reads the rooted entities of an IFC (STEP) file: #n=IFCTYPE('GlobalId',owner,'Name',...).</summary>
        private static bool Open(string file)
        {
            if (string.IsNullOrEmpty(file) || !File.Exists(file)) return false;
            Objects.Clear();
            Selection.Clear();
            foreach (Match entity in Regex.Matches(File.ReadAllText(file),
                @"#\d+\s*=\s*(IFC[A-Z0-9]+)\s*\(\s*'([0-9A-Za-z_$]{22})'\s*,\s*(?:\$|#\d+)\s*,\s*(?:'((?:[^']|'')*)'|\$)"))
            {
                string type = entity.Groups[1].Value;
                type = TypeNames.FirstOrDefault(t => t.Equals(type, StringComparison.OrdinalIgnoreCase))
                    ?? "Ifc" + type.Substring(3, 1) + type.Substring(4).ToLowerInvariant();
                Objects[entity.Groups[2].Value] = new[] { type, entity.Groups[3].Value.Replace("''", "'") };
            }
            return true;
        }
    }
}
