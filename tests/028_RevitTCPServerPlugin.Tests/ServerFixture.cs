/*
 * Starts one plugin host that a whole test collection shares. It picks a free loopback port and
 * writes a Port.xml that points at it, keeping any existing port file so it can be restored later.
 * It points the add-in manifest at the built DLL, starts the host, then saves and opens a sample
 * model. Tests reach the server through Send and Command, which send "1" plus XML and read a reply
 * with a length header. Dispose stops the host and restores or deletes Port.xml.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using RevitHost;
using Xunit;

namespace RevitTCPServerPlugin.Tests
{
    /// <summary>
    /// One example host per test run: the add-in started as Revit starts it, on a free port written
    /// to Port.xml, with the sample document open.
    /// </summary>
    public sealed class ServerFixture : IDisposable
    {
        public readonly Host Host = new Host();
        public readonly Document Document;
        public readonly string Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
        public readonly string SamplePath;
        public readonly int Port;
        readonly string savedPortFile;

        public ServerFixture()
        {
            // Binding to port 0 lets the OS pick a free port. The probe is stopped at once so that
            // the server can bind that number.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            string portFile = Path.Combine(Host.PortFolder, "Port.xml");
            // Dispose writes this text back; null means no port file existed, and Dispose then
            // deletes the one installed here.
            savedPortFile = File.Exists(portFile) ? File.ReadAllText(portFile) : null;
            string ours = Path.Combine(Folder, "Port.xml");
            // For port 50123 this writes <PortNumber Number="50123" />.
            File.WriteAllText(ours, "<PortNumber Number=\"" + Port + "\" />");
            Host.InstallPortFile(ours);

            string bin = AppDomain.CurrentDomain.BaseDirectory;
            string manifest = Path.Combine(Folder, "RevitTCPServerPlugin.addin");
            // The copied manifest names the assembly relatively, and it now lives in the temp
            // folder. The absolute path makes the host load the DLL from the test output folder.
            File.WriteAllText(manifest, File.ReadAllText(Path.Combine(bin, "RevitTCPServerPlugin.addin"))
                .Replace("<Assembly>RevitTCPServerPlugin.dll", "<Assembly>" + Path.Combine(bin, "RevitTCPServerPlugin.dll")));
            // If the host does not return Succeeded, the fixture fails to build, and with it every
            // test in the collection.
            Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, Host.Start(manifest));
            SamplePath = Path.Combine(Folder, "Sample.rvt");
            // The model is saved to SamplePath before it is opened, so Document and the FilePath
            // sent by Command refer to the same file.
            SampleModel.Create(Host.Application, SamplePath).SaveAs(SamplePath);
            Document = Host.Open(SamplePath);
        }

        /// <summary>
        /// Sends one request as the client does ("1" + XML) and returns the reply: its ten-digit header
        /// must count the UTF-8 bytes of the XML that follows.
        /// </summary>
        public XElement Send(string xml)
        {
            using (TcpClient client = new TcpClient("127.0.0.1", Port))
            {
                NetworkStream stream = client.GetStream();
                // Each Read gives up after 30 seconds instead of blocking forever on a silent
                // server.
                stream.ReadTimeout = 30000;
                byte[] request = Encoding.UTF8.GetBytes("1" + xml);
                stream.Write(request, 0, request.Length);
                byte[] header = ReadExactly(stream, 10);
                // The header is ten ASCII digits; "0000000042" means 42 bytes of UTF-8 XML follow.
                int length = int.Parse(Encoding.ASCII.GetString(header));
                string body = Encoding.UTF8.GetString(ReadExactly(stream, length));
                LastReplyLength = body.Length;
                return XElement.Parse(body);
            }
        }

        /// <summary>
        /// Set by each Send to the character count of the decoded body, which is smaller than the
        /// byte count when it holds multi-byte characters.
        /// </summary>
        public int LastReplyLength;

        static byte[] ReadExactly(NetworkStream stream, int count)
        {
            byte[] buffer = new byte[count];
            int read = 0;
            while (read < count)
            {
                // Read may return fewer bytes than asked, so the loop continues until count is
                // reached. A result of 0 means the server closed the connection.
                int n = stream.Read(buffer, read, count - read);
                if (n == 0) throw new IOException("Connection closed after " + read + " of " + count + " bytes.");
                read += n;
            }
            return buffer;
        }

        public XElement Command(string text, string attributes = "", string children = "")
        {
            // The text, attributes and children strings go into the XML exactly as given.
            // attributes is raw attribute text placed after FilePath, and children is raw inner
            // XML.
            return Send("<RevitCommand Text=\"" + text + "\" FilePath=\"" + SamplePath + "\" " + attributes + ">" + children + "</RevitCommand>");
        }

        public Element ByName<T>(string name) where T : Element
        {
            // First throws if no element of class T in the open document has this name.
            return new FilteredElementCollector(Document).OfClass(typeof(T)).First(e => e.Name == name);
        }

        public void Dispose()
        {
            Host.Stop();
            string portFile = Path.Combine(Host.PortFolder, "Port.xml");
            // The host is stopped first, then the machine's Port.xml is put back as it was before
            // the fixture ran.
            if (savedPortFile != null) File.WriteAllText(portFile, savedPortFile); else File.Delete(portFile);
        }
    }

    /// <summary>
    /// Test classes marked with this collection name share one ServerFixture, built before their
    /// first test and disposed after their last.
    /// </summary>
    [CollectionDefinition("server")]
    public class ServerCollection : ICollectionFixture<ServerFixture> { }
}
