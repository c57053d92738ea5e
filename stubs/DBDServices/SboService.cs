// Stand-in for the STLB-Bau SBO web service (029): sessions, the GUI address (home or a preset group)
// and the groups the user takes over in it, GetData, BatchCompute and regions, over SOAP (XmlSerializer,
// namespace http://fdata.de/SBOService/V2). The data file holds the users, the catalogue, the regions
// and the catalogue's groups in the service's own XML (root element in the service namespace):
//   <SBOService><User Login="" Password=""/><Catalog Name="" Year="" Month=""/><Region Id=""/>
//     <SBOGroup>...</SBOGroup></SBOService>
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Web;
using System.Xml;

namespace DBDServices
{
    public class SboService : SoapHost
    {
        public const string ServiceNamespace = "http://fdata.de/SBOService/V2";
        const string Xsi = "http://www.w3.org/2001/XMLSchema-instance";

        sealed class Session
        {
            public string CallbackUrl = "";
            public readonly List<string> Chosen = new List<string>();
        }

        readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>();
        readonly XmlNamespaceManager ns;

        public SboService(string baseUrl, string dataFile) : base(baseUrl, dataFile)
        {
            ns = new XmlNamespaceManager(Data.NameTable);
            ns.AddNamespace("s", ServiceNamespace);
        }

        protected override string Namespace => ServiceNamespace;

        /// <summary>The GUI page last handed out (the page the browser shows).</summary>
        public string GuiUrl { get; private set; }

        XmlElement Group(string id) =>
            (XmlElement)Data.SelectSingleNode("/s:SBOService/s:SBOGroup[s:Id='" + id.Replace("'", "") + "']", ns);

        protected override void Operation(string name, XmlElement request, XmlWriter response)
        {
            var errors = new List<string>();
            var values = new List<Action>();
            Session session = null;
            string sessionId = Arg(request, "sessionId");
            if (name != "BeginSession" && !sessions.TryGetValue(sessionId, out session)) errors.Add("Ungültige Sitzung");
            var catalog = (XmlElement)Data.SelectSingleNode("/s:SBOService/s:Catalog", ns);
            Action catalogue = () =>
            {
                response.WriteElementString("CatalogName", ServiceNamespace, catalog.GetAttribute("Name"));
                response.WriteElementString("CatalogVersionYear", ServiceNamespace, catalog.GetAttribute("Year"));
                response.WriteElementString("CatalogVersionMonth", ServiceNamespace, catalog.GetAttribute("Month"));
            };
            if (errors.Count == 0) switch (name)
            {
                case "BeginSession":
                    var user = (XmlElement)Data.SelectSingleNode("/s:SBOService/s:User[@Login='" + Arg(request, "login").Replace("'", "") + "']", ns);
                    if (user == null || user.GetAttribute("Password") != Arg(request, "password")) { errors.Add("Anmeldung fehlgeschlagen: Benutzer oder Kennwort falsch"); break; }
                    string id = Guid.NewGuid().ToString();
                    sessions[id] = new Session();
                    values.Add(() =>
                    {
                        response.WriteStartElement("Session", ServiceNamespace);
                        response.WriteElementString("Id", ServiceNamespace, id);
                        response.WriteEndElement();
                    });
                    break;
                case "EndSession":
                    sessions.Remove(sessionId);
                    break;
                case "InitializeGui":
                    session.CallbackUrl = Arg(request, "callbackUrl");
                    break;
                case "HomeGui":
                    GuiUrl = BaseUrl + "gui/" + sessionId;
                    values.Add(() => response.WriteElementString("GuiUrl", ServiceNamespace, GuiUrl));
                    break;
                case "SetDataGui":
                    string groupId = Arg(ArgElement(request, "groupDescription"), "Id");
                    if (Group(groupId) == null) { errors.Add("Unbekannte Gruppe " + groupId); break; }
                    GuiUrl = BaseUrl + "gui/" + sessionId + "?group=" + groupId;
                    values.Add(() => response.WriteElementString("GuiUrl", ServiceNamespace, GuiUrl));
                    break;
                case "GetData":
                    values.Add(catalogue);
                    values.Add(() =>
                    {
                        response.WriteStartElement("Groups", ServiceNamespace);
                        foreach (string chosen in session.Chosen) Group(chosen).WriteTo(response);
                        response.WriteEndElement();
                    });
                    break;
                case "BatchCompute":
                    bool completion = Arg(request, "withCompletion") == "true";
                    var descriptions = ArgElement(request, "groupDescriptions").ChildNodes.OfType<XmlElement>().ToList();
                    foreach (XmlElement description in descriptions)
                        if (Group(Arg(description, "Id")) == null) errors.Add("Unbekannte Gruppe " + Arg(description, "Id"));
                    values.Add(catalogue);
                    values.Add(() =>
                    {
                        response.WriteStartElement("Groups", ServiceNamespace);
                        foreach (XmlElement description in descriptions) Computed(description, completion).WriteTo(response);
                        response.WriteEndElement();
                    });
                    break;
                case "SetCurrentRegion":
                    string region = Arg(request, "regionId");
                    if (Data.SelectSingleNode("/s:SBOService/s:Region[@Id='" + region.Replace("'", "") + "']", ns) == null) errors.Add("Unbekannte Region " + region);
                    break;
                default:
                    throw new SoapFault("Nicht unterstützt: " + name);
            }
            response.WriteStartElement(name + "Result", ServiceNamespace);
            if (errors.Count > 0)
            {
                response.WriteStartElement("Messages", ServiceNamespace);
                foreach (string error in errors)
                {
                    response.WriteStartElement("SBOAPIMessage", ServiceNamespace);
                    response.WriteAttributeString("xsi", "type", Xsi, "SBOAPIError");
                    response.WriteElementString("Code", ServiceNamespace, "1");
                    response.WriteElementString("Message", ServiceNamespace, error);
                    response.WriteEndElement();
                }
                response.WriteEndElement();
            }
            else foreach (Action value in values) value();
            response.WriteEndElement();
        }

        // The catalogue's group for a description: the caller's external id, complete when every
        // property of the group is given (or completion was asked for).
        XmlElement Computed(XmlElement description, bool completion)
        {
            var result = Data.CreateElement("SBOGroupResult", ServiceNamespace);
            var group = (XmlElement)Group(Arg(description, "Id")).CloneNode(true);
            var given = new HashSet<string>(description.SelectNodes("s:Properties/*/s:Id", ns).Cast<XmlNode>().Select(n => n.InnerText));
            bool complete = completion || group.SelectNodes("s:Properties/*/s:Id", ns).Cast<XmlNode>().All(n => given.Contains(n.InnerText));
            ((XmlElement)group.SelectSingleNode("s:ExternalId", ns)).InnerText = Arg(description, "ExternalId");
            ((XmlElement)group.SelectSingleNode("s:IsComplete", ns)).InnerText = complete ? "true" : "false";
            var element = Data.CreateElement("Group", ServiceNamespace);
            foreach (XmlNode child in group.ChildNodes) element.AppendChild(child.CloneNode(true));
            result.AppendChild(element);
            return result;
        }

        // The GUI page: the groups to take over; "?choose=ID" is the user's takeover of group ID.
        protected override string Page(HttpListenerRequest request, string body, out string contentType)
        {
            contentType = "text/html; charset=utf-8";
            string[] path = request.Url.AbsolutePath.Trim('/').Split('/');
            Session session;
            lock (Data) if (path.Length < 2 || path[path.Length - 2] != "gui" || !sessions.TryGetValue(path[path.Length - 1], out session)) return null;
            string choose = HttpUtility.ParseQueryString(request.Url.Query)["choose"];
            var page = new System.Text.StringBuilder("<html><head><title>STLB-Bau</title></head><body><ul>");
            lock (Data)
            {
                if (choose != null)
                {
                    if (Group(choose) == null) return null;
                    session.Chosen.Clear();
                    session.Chosen.Add(choose);
                }
                foreach (XmlElement group in Data.SelectNodes("/s:SBOService/s:SBOGroup", ns))
                    page.AppendFormat("<li><a href=\"?choose={0}\">{1}</a></li>", group.SelectSingleNode("s:Id", ns).InnerText,
                        HttpUtility.HtmlEncode(group.SelectSingleNode("s:BriefDescription", ns).InnerText));
                page.AppendFormat("</ul><a href=\"{0}\">Übernehmen</a></body></html>", HttpUtility.HtmlEncode(session.CallbackUrl));
            }
            return page.ToString();
        }
    }
}
