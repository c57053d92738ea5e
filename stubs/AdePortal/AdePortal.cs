// Stand-in for the tendering portal's REST API (005): startsession, endsession and export under
// "/<version>/...", the portal page of a session (where the user marks positions) and the download
// of an export. The portal cannot be had, so this plain server on this machine answers from a data
// file that the run supplies: the positions of the portal's catalogue,
//   <AdePortal><Position ID="" ShortText="" Qty="" QU=""><Item xmlns="GAEB namespace">...</Item></Position></AdePortal>
// Exports in GAEB DA XML carry the marked positions' items; every other format gets the positions
// as plain text lines, as this stand-in has no converters.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;
using System.Xml;

namespace AdePortal
{
    public class Portal : IDisposable
    {
        sealed class Session
        {
            public readonly List<string> Marked = new List<string>();
        }

        readonly HttpListener listener = new HttpListener();
        readonly XmlDocument data = new XmlDocument();
        readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>();
        readonly Dictionary<string, string> downloads = new Dictionary<string, string>();

        /// <summary>Base address without the trailing "/", as the API's clients take it.</summary>
        public string BaseUrl { get; }

        /// <summary>The portal page last handed out by startsession (the page the window shows).</summary>
        public string StartPageUrl { get; private set; }

        /// <summary>Every API path called, in order, for the host to look at.</summary>
        public List<string> Calls { get; } = new List<string>();

        public Portal(string baseUrl, string dataFile)
        {
            BaseUrl = baseUrl.TrimEnd('/');
            data.Load(dataFile);
            listener.Prefixes.Add(BaseUrl + "/");
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); }
                catch (Exception) { return; }
                string text, type = "application/json";
                int status = 200;
                try
                {
                    lock (data) text = Answer(context.Request, ref type);
                    if (text == null) { status = 404; text = "not found"; }
                }
                catch (Exception ex) { status = 500; text = ex.Message; }
                byte[] bytes = Encoding.UTF8.GetBytes(text);
                context.Response.StatusCode = status;
                context.Response.KeepAlive = false;
                context.Response.ContentType = type + "; charset=utf-8";
                context.Response.ContentLength64 = bytes.Length;
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        string Answer(HttpListenerRequest request, ref string type)
        {
            string[] path = request.Url.AbsolutePath.Trim('/').Split('/').Select(HttpUtility.UrlDecode).ToArray();
            if (path.Length >= 2 && path[0] == "portal" && sessions.TryGetValue(path[1], out Session page))
            {
                type = "text/html";
                string mark = HttpUtility.ParseQueryString(request.Url.Query)["mark"];
                if (mark != null)
                {
                    if (Position(mark) == null) return null;
                    if (!page.Marked.Contains(mark)) page.Marked.Add(mark);
                }
                return "<html><head><title>Portal</title></head><body>" + string.Join("", data.SelectNodes("/AdePortal/Position").Cast<XmlElement>()
                    .Select(p => "<p><a href=\"?mark=" + p.GetAttribute("ID") + "\">" + HttpUtility.HtmlEncode(p.GetAttribute("ShortText")) + "</a></p>")) + "</body></html>";
            }
            if (path.Length == 2 && path[0] == "download" && downloads.TryGetValue(path[1], out string document))
            {
                type = "text/plain";
                return document;
            }
            if (path.Length < 2) return null;
            Calls.Add(string.Join("/", path.Skip(1)));
            var values = new Dictionary<string, string>();
            for (int i = 2; i + 1 < path.Length; i += 2) values[path[i]] = path[i + 1];
            string sessionId = request.Headers["X-Api-Session"] ?? "";
            sessions.TryGetValue(sessionId, out Session session);
            switch (path[1])
            {
                case "startsession":
                    if (!values.ContainsKey("software")) return Failure("Keine Software-ID");
                    string id = Guid.NewGuid().ToString("N");
                    sessions[id] = new Session();
                    StartPageUrl = BaseUrl + "/portal/" + id;
                    return "{\"IsSuccess\":true,\"ApiSession\":\"" + id + "\",\"InterfaceVersion\":\"" + path[0] + "\",\"ResultUri\":\"" + StartPageUrl + "\",\"RequestedIEVersion\":[11]}";
                case "endsession":
                    if (session == null) return Failure("Die Sitzung ist nicht bekannt.");
                    sessions.Remove(sessionId);
                    return "{\"IsSuccess\":true}";
                case "export":
                    if (session == null) return Failure("Die Sitzung ist nicht bekannt.");
                    if (!values.TryGetValue("format", out string format)) return Failure("Kein Format");
                    if (values["source"] != "marked" || session.Marked.Count == 0) return Failure("Es sind keine Positionen markiert.");
                    string token = Guid.NewGuid().ToString("N");
                    downloads[token] = Export(session.Marked.Select(Position).ToList(), format, values);
                    return "{\"IsSuccess\":true,\"ResultUri\":\"" + BaseUrl + "/download/" + token + "\"}";
                default:
                    return null;
            }
        }

        XmlElement Position(string id) => (XmlElement)data.SelectSingleNode("/AdePortal/Position[@ID='" + id.Replace("'", "") + "']");

        static string Export(List<XmlElement> positions, string format, Dictionary<string, string> values)
        {
            if (format == "gaebxml" || format == "orca_gaebxml")
            {
                var items = positions.Select(p => (XmlElement)p.SelectSingleNode("*")).ToList();
                string ns = items[0].NamespaceURI;
                var doc = new XmlDocument();
                doc.LoadXml("<GAEB xmlns=\"" + ns + "\"><GAEBInfo><Version>3.2</Version></GAEBInfo><Award><DP>" +
                            (values.TryGetValue("type", out string phase) ? phase : "81") + "</DP><BoQ><BoQBody><Itemlist /></BoQBody></BoQ></Award></GAEB>");
                XmlNode list = doc.GetElementsByTagName("Itemlist", ns)[0];
                foreach (XmlElement item in items) list.AppendChild(doc.ImportNode(item, true));
                return doc.OuterXml;
            }
            var text = new StringBuilder(format + "\r\n");
            foreach (XmlElement p in positions)
                text.Append(p.GetAttribute("ID")).Append(';').Append(p.GetAttribute("ShortText")).Append(';').Append(p.GetAttribute("Qty")).Append(';').Append(p.GetAttribute("QU")).Append("\r\n");
            return text.ToString();
        }

        static string Failure(string message) =>
            "{\"IsSuccess\":false,\"ErrorCode\":1,\"DisplayTitle\":\"ausschreiben.de\",\"DisplayMessage\":\"" + message + "\"}";

        public void Dispose()
        {
            listener.Close();
        }
    }
}
