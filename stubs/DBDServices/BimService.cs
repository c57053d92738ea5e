// Stand-in for the DBD-BIM web service (010): sessions, the GUI address and the element the user
// takes over in it, element descriptions, taxonomies, prices and DIN SPEC features, BIM key updates
// and regions, over SOAP (XmlSerializer, namespace http://fdata.de/BIMService/V1). The data file
// holds the users, data languages, regions and elements, the element data in the service's own XML
// (root element in the service namespace):
//   <BIMService><Language Code="" Name=""/><User Login="" Password=""/><Region Id=""/>
//     <Element BIMKey=""><ElementDescription/><Taxonomies/><ElementDetail/><FeatureSet/>
//       <Update To=""><Warning Code="">text</Warning></Update></Element></BIMService>
using System;
using System.Collections.Generic;
using System.Net;
using System.Web;
using System.Xml;

namespace DBDServices
{
    public class BimService : SoapHost
    {
        public const string ServiceNamespace = "http://fdata.de/BIMService/V1";
        const string Xsi = "http://www.w3.org/2001/XMLSchema-instance";

        sealed class Session
        {
            public string CallbackUrl = "", CurrentKey = "", Region = "";
        }

        readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>();
        readonly XmlNamespaceManager ns;

        public BimService(string baseUrl, string dataFile) : base(baseUrl, dataFile)
        {
            ns = new XmlNamespaceManager(Data.NameTable);
            ns.AddNamespace("b", ServiceNamespace);
        }

        protected override string Namespace => ServiceNamespace;

        /// <summary>The GUI page last handed out (the page the browser shows).</summary>
        public string GuiUrl { get; private set; }

        protected override void Operation(string name, XmlElement request, XmlWriter response)
        {
            var errors = new List<string>();
            var warnings = new List<XmlElement>();
            var values = new List<Action>();
            Action first = null;
            Session session = null;
            if (name != "BeginSession" && name != "GetDataLanguages" && name != "GetRegions"
                && !sessions.TryGetValue(Arg(request, "SessionId") + Arg(request, "sessionId"), out session))
                errors.Add("Ungültige Sitzung");
            XmlElement element = null;
            string key = Arg(request, "BIMKey") + Arg(request, "bimKey");
            if (session != null && key != "")
            {
                element = (XmlElement)Data.SelectSingleNode("/b:BIMService/b:Element[@BIMKey='" + key.Replace("'", "") + "']", ns);
                if (element == null) errors.Add("Unbekannter BIM-Key " + key);
            }
            if (errors.Count == 0) switch (name)
            {
                case "GetDataLanguages":
                    values.Add(() =>
                    {
                        response.WriteStartElement("LanguageInfos", ServiceNamespace);
                        foreach (XmlElement language in Data.SelectNodes("/b:BIMService/b:Language", ns))
                        {
                            response.WriteStartElement("BIMAPILanguageInfo", ServiceNamespace);
                            response.WriteElementString("LanguageCode", ServiceNamespace, language.GetAttribute("Code"));
                            response.WriteElementString("Name", ServiceNamespace, language.GetAttribute("Name"));
                            response.WriteEndElement();
                        }
                        response.WriteEndElement();
                    });
                    break;
                case "BeginSession":
                    var user = (XmlElement)Data.SelectSingleNode("/b:BIMService/b:User[@Login='" + Arg(request, "Login").Replace("'", "") + "']", ns);
                    if (user == null || user.GetAttribute("Password") != Arg(request, "Password")) { errors.Add("Anmeldung fehlgeschlagen"); break; }
                    if (Data.SelectSingleNode("/b:BIMService/b:Language[@Code='" + Arg(request, "DataLanguage").Replace("'", "") + "']", ns) == null) { errors.Add("Unbekannte Datensprache"); break; }
                    string id = Guid.NewGuid().ToString();
                    sessions[id] = new Session { Region = ((XmlElement)Data.SelectSingleNode("/b:BIMService/b:Region", ns))?.GetAttribute("Id") ?? "" };
                    values.Add(() => response.WriteElementString("SessionId", ServiceNamespace, id));
                    break;
                case "EndSession":
                    sessions.Remove(Arg(request, "SessionId"));
                    break;
                case "InitializeGui":
                    session.CallbackUrl = Arg(request, "CallbackUrl");
                    break;
                case "PresetGuiHome":
                case "PresetGuiBIMKey":
                    GuiUrl = BaseUrl + "gui/" + Arg(request, "SessionId") + (key == "" ? "" : "?key=" + HttpUtility.UrlEncode(key));
                    values.Add(() => response.WriteElementString("GuiUrl", ServiceNamespace, GuiUrl));
                    break;
                case "GetCurrentBIMKey":
                    values.Add(() => response.WriteElementString("BIMKey", ServiceNamespace, session.CurrentKey));
                    break;
                case "GetBIMElementDescription":
                    values.Add(() => Copy(element, "ElementDescription", response));
                    break;
                case "GetBIMElementTaxonomies":
                    values.Add(() => Copy(element, "Taxonomies", response));
                    break;
                case "GetBIMElementWorkItemsPricing":
                    values.Add(() => Copy(element, "ElementDetail", response));
                    break;
                case "GetDINSPECFeatures":
                    values.Add(() => Copy(element, "FeatureSet", response));
                    break;
                case "IsBIMKeyUpdateAvailable":
                    bool available = element.SelectSingleNode("b:Update", ns) != null;
                    first = () => response.WriteElementString("IsUpdateAvailable", ServiceNamespace, available ? "true" : "false");
                    break;
                case "UpdateBIMKey":
                    var update = (XmlElement)element.SelectSingleNode("b:Update", ns);
                    foreach (XmlElement warning in element.SelectNodes("b:Update/b:Warning", ns)) warnings.Add(warning);
                    values.Add(() =>
                    {
                        response.WriteElementString("BIMKey", ServiceNamespace, update == null ? key : update.GetAttribute("To"));
                        response.WriteElementString("BIMKeyUpdated", ServiceNamespace, update == null ? "false" : "true");
                    });
                    break;
                case "GetCurrentRegion":
                    values.Add(() => response.WriteElementString("RegionId", ServiceNamespace, session.Region));
                    break;
                case "SetCurrentRegion":
                    string region = Arg(request, "RegionId");
                    if (Data.SelectSingleNode("/b:BIMService/b:Region[@Id='" + region.Replace("'", "") + "']", ns) == null) errors.Add("Unbekannte Region " + region);
                    else session.Region = region;
                    break;
                default:
                    throw new SoapFault("Nicht unterstützt: " + name);
            }
            response.WriteStartElement(name + "Result", ServiceNamespace);
            // This result alone has its value before the messages.
            first?.Invoke();
            if (errors.Count > 0 || warnings.Count > 0)
            {
                response.WriteStartElement("Messages", ServiceNamespace);
                foreach (string error in errors) Message(response, "BIMAPIError", "1", error);
                foreach (XmlElement warning in warnings) Message(response, "BIMAPIWarning", warning.GetAttribute("Code"), warning.InnerText);
                response.WriteEndElement();
            }
            if (errors.Count == 0) foreach (Action value in values) value();
            response.WriteEndElement();
        }

        static void Message(XmlWriter response, string type, string code, string text)
        {
            response.WriteStartElement("BIMAPIMessage", ServiceNamespace);
            response.WriteAttributeString("xsi", "type", Xsi, type);
            response.WriteElementString("Code", ServiceNamespace, code);
            response.WriteElementString("Message", ServiceNamespace, text);
            response.WriteEndElement();
        }

        void Copy(XmlElement element, string part, XmlWriter response)
        {
            XmlNode node = element.SelectSingleNode("b:" + part, ns);
            if (node != null) node.WriteTo(response);
        }

        // The GUI page: the elements to take over; "?choose=KEY" is the user's takeover of KEY.
        protected override string Page(HttpListenerRequest request, string body, out string contentType)
        {
            contentType = "text/html; charset=utf-8";
            string[] path = request.Url.AbsolutePath.Trim('/').Split('/');
            Session session;
            lock (Data) if (path.Length < 2 || path[path.Length - 2] != "gui" || !sessions.TryGetValue(path[path.Length - 1], out session)) return null;
            string choose = HttpUtility.ParseQueryString(request.Url.Query)["choose"];
            var page = new System.Text.StringBuilder("<html><head><title>DBD-BIM</title></head><body><ul>");
            lock (Data)
            {
                if (choose != null)
                {
                    if (Data.SelectSingleNode("/b:BIMService/b:Element[@BIMKey='" + choose.Replace("'", "") + "']", ns) == null) return null;
                    session.CurrentKey = choose;
                }
                foreach (XmlElement element in Data.SelectNodes("/b:BIMService/b:Element", ns))
                    page.AppendFormat("<li><a href=\"?choose={0}\">{0}</a></li>", HttpUtility.HtmlEncode(element.GetAttribute("BIMKey")));
                page.AppendFormat("</ul><a href=\"{0}\">Übernehmen</a></body></html>", HttpUtility.HtmlEncode(session.CallbackUrl));
            }
            return page.ToString();
        }
    }
}
