// Stand-in for the STLB-Bau online text service (053): Login, Clear, GAEBIn, Edit, GAEBOut and Logout
// over SOAP, the GAEB upload and download addresses it hands out, and the editor page. The data file
// names the users, the empty GAEB document and the texts that the editor offers:
//   <STLBBauOnline><User Name="" Password=""/><Template><GAEB .../></Template><Text ID=""><Item .../></Text></STLBBauOnline>
using System;
using System.Collections.Generic;
using System.Net;
using System.Web;
using System.Xml;

namespace DBDServices
{
    public class StlbBauOnline : SoapHost
    {
        public const string ServiceNamespace = "urn:STLBBau_WSDL_V1";

        sealed class Session
        {
            public XmlDocument Document;
            public string OkExitUrl;
        }

        readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>();

        public StlbBauOnline(string baseUrl, string dataFile) : base(baseUrl, dataFile) { }

        /// <summary>The editor page last handed out by Edit (the page the browser shows).</summary>
        public string EditorUrl { get; private set; }

        protected override string Namespace => ServiceNamespace;

        protected override void Operation(string name, XmlElement request, XmlWriter response)
        {
            if (name == "Login")
            {
                XmlElement user = (XmlElement)Data.SelectSingleNode("/STLBBauOnline/User[@Name='" + Arg(request, "UserName").Replace("'", "") + "']");
                if (user == null || user.GetAttribute("Password") != Arg(request, "Password"))
                    throw new SoapFault("Anmeldung fehlgeschlagen: Benutzer oder Kennwort falsch");
                string id = Guid.NewGuid().ToString("N");
                sessions[id] = new Session();
                response.WriteElementString("SessionId", ServiceNamespace, id);
                response.WriteElementString("StatusKey", ServiceNamespace, "0");
                response.WriteElementString("StatusMessage", ServiceNamespace, "");
                return;
            }
            string sessionId = Arg(request, "SessionId");
            if (!sessions.TryGetValue(sessionId, out Session session)) throw new SoapFault("Unbekannte Sitzung");
            switch (name)
            {
                case "Clear":
                    session.Document = null;
                    break;
                case "GAEBIn":
                    response.WriteElementString("InGaebUrl", ServiceNamespace, BaseUrl + "gaebin/" + sessionId);
                    break;
                case "Edit":
                    session.OkExitUrl = Arg(request, "OKExitUrl");
                    EditorUrl = BaseUrl + "edit/" + sessionId;
                    response.WriteElementString("StartUrl", ServiceNamespace, EditorUrl);
                    break;
                case "GAEBOut":
                    if (Arg(request, "GAEBVersion") != "3.1") throw new SoapFault("GAEB-Version nicht unterstützt: " + Arg(request, "GAEBVersion"));
                    response.WriteElementString("OutGaebUrl", ServiceNamespace, BaseUrl + "gaebout/" + sessionId);
                    break;
                case "Logout":
                    sessions.Remove(sessionId);
                    break;
                default:
                    throw new SoapFault("Unbekannte Operation " + name);
            }
        }

        protected override string Page(HttpListenerRequest request, string body, out string contentType)
        {
            contentType = "text/html; charset=utf-8";
            string[] path = request.Url.AbsolutePath.Trim('/').Split('/');
            if (path.Length < 2) return null;
            Session session;
            lock (Data) if (!sessions.TryGetValue(path[path.Length - 1], out session)) return null;
            string kind = path[path.Length - 2];
            lock (Data)
            {
                if (kind == "gaebin" && request.HttpMethod == "POST")
                {
                    session.Document = new XmlDocument();
                    session.Document.LoadXml(UploadedFile(body, request.ContentType));
                    return "OK";
                }
                if (kind == "gaebout")
                {
                    contentType = "text/xml; charset=utf-8";
                    return Document(session).OuterXml;
                }
                if (kind == "edit")
                {
                    string choose = HttpUtility.ParseQueryString(request.Url.Query)["choose"];
                    if (choose != null) Add(session, choose);
                    return EditorPage(session);
                }
            }
            return null;
        }

        XmlDocument Document(Session session)
        {
            if (session.Document == null)
            {
                session.Document = new XmlDocument();
                session.Document.LoadXml(((XmlElement)Data.SelectSingleNode("/STLBBauOnline/Template/*")).OuterXml);
            }
            return session.Document;
        }

        // The user takes a text of the catalogue into the document: a new item at the end of the item list.
        void Add(Session session, string textId)
        {
            XmlNode text = Data.SelectSingleNode("/STLBBauOnline/Text[@ID='" + textId.Replace("'", "") + "']/*");
            if (text == null) throw new ArgumentException("Unbekannter Text " + textId);
            XmlDocument doc = Document(session);
            XmlNodeList lists = doc.GetElementsByTagName("Itemlist", doc.DocumentElement.NamespaceURI);
            XmlNode list = lists[lists.Count - 1];
            var item = (XmlElement)doc.ImportNode(text, true);
            item.SetAttribute("RNoPart", (list.ChildNodes.Count + 1).ToString());
            list.AppendChild(item);
        }

        string EditorPage(Session session)
        {
            var page = new System.Text.StringBuilder("<html><head><title>STLB-Bau Online</title></head><body><ul>");
            foreach (XmlElement text in Data.SelectNodes("/STLBBauOnline/Text"))
                page.AppendFormat("<li><a href=\"?choose={0}\">{0}</a></li>", HttpUtility.HtmlEncode(text.GetAttribute("ID")));
            page.AppendFormat("</ul><a href=\"{0}\">OK</a></body></html>", HttpUtility.HtmlEncode(session.OkExitUrl));
            return page.ToString();
        }

        // The single file part of a multipart/form-data body.
        static string UploadedFile(string body, string contentType)
        {
            string boundary = "--" + contentType.Substring(contentType.IndexOf("boundary=", StringComparison.Ordinal) + 9);
            int start = body.IndexOf("\r\n\r\n", body.IndexOf(boundary, StringComparison.Ordinal), StringComparison.Ordinal) + 4;
            int end = body.IndexOf("\r\n" + boundary, start, StringComparison.Ordinal);
            return body.Substring(start, end - start);
        }
    }
}
