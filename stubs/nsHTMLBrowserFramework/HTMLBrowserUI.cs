// Stand-in for the DBD "Kostenelemente" catalogue browser framework nsHTMLBrowserFramework (an
// installed outside program that 002 drives through ProcessXML). The browser's own pages cannot be
// had, so this plain stand-in keeps the connected product and the element being edited, and answers
// the requests BTIn, Edit, BTOut, SetVariables and GAEBOut from a data file beside it,
// nsHTMLBrowserFramework.xml:
//   <DBDBrowser><ProductList><Product GUID="" Type="" Caption="" VersM="" VersY="" Catalog=""/></ProductList>
//     <Edit Choose="element ID the user picks" UserAbort="No|Yes"/>
//     <Bauteil ID="" CatalogName="" Caption="" OutlTxt="" Version="" IsValid="" IsComplete="">
//       <APR .../><Var Name="" Caption="" Unit=""/><Item xmlns="GAEB">...</Item></Bauteil></DBDBrowser>
// A position's quantity is its QtyMathTerm with the element's variables put in.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;

namespace nsHTMLBrowserFramework
{
    static class Catalogue
    {
        public static XmlDocument Load()
        {
            var data = new XmlDocument();
            data.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "nsHTMLBrowserFramework.xml"));
            return data;
        }
    }

    public class TProductBrowserUI
    {
        /// <summary>The installed element catalogues (products of type BT) as a ProductList document.</summary>
        public string GetBTProductList()
        {
            XmlDocument data = Catalogue.Load();
            var list = new XmlDocument();
            list.AppendChild(list.CreateElement("ProductList"));
            foreach (XmlElement product in data.SelectNodes("/DBDBrowser/ProductList/Product[@Type='BT']"))
                list.DocumentElement.AppendChild(list.ImportNode(product, true));
            return list.OuterXml;
        }
    }

    public class THTMLBrowserUIExt
    {
        XmlDocument data;
        XmlElement element;
        readonly Dictionary<string, string> variables = new Dictionary<string, string>();

        /// <summary>Opens the browser on the product; an unknown product throws.</summary>
        public void Connect(string productGuid)
        {
            data = Catalogue.Load();
            if (data.SelectSingleNode("/DBDBrowser/ProductList/Product[@GUID='" + productGuid.Replace("'", "") + "']") == null)
                throw new ArgumentException("Produkt nicht installiert: " + productGuid);
            element = null;
        }

        public void Disconnect()
        {
            data = null;
            element = null;
        }

        /// <summary>Answers one request; Response (and ResponseData for GAEBOut) carry the answer.</summary>
        public bool ProcessXML(string Request, string RequestData, ref string Response, ref string ResponseData)
        {
            if (data == null) throw new InvalidOperationException("Keine Verbindung zum Katalog");
            // An empty request is refused: no answer.
            if (string.IsNullOrEmpty(Request)) return false;
            var request = new XmlDocument();
            request.LoadXml(Request);
            string ns = request.DocumentElement.NamespaceURI;
            var verb = (XmlElement)request.DocumentElement.FirstChild;
            var response = new XmlDocument();
            response.AppendChild(response.CreateElement("Response", ns));
            switch (verb.LocalName)
            {
                case "BTIn":
                    element = Element(((XmlElement)verb.GetElementsByTagName("BTG", ns)[0]).GetAttribute("ID"));
                    variables.Clear();
                    break;
                case "Edit":
                    var edit = (XmlElement)data.SelectSingleNode("/DBDBrowser/Edit");
                    if (edit.GetAttribute("UserAbort") == "Yes") element = null;
                    else if (element == null) element = Element(edit.GetAttribute("Choose"));
                    break;
                case "BTOut":
                    if (element == null) break;
                    XmlElement bauteil = response.CreateElement("Bauteil", ns);
                    bauteil.SetAttribute("IsValid", element.GetAttribute("IsValid"));
                    bauteil.SetAttribute("IsComplete", element.GetAttribute("IsComplete"));
                    XmlElement btg = response.CreateElement("BTG", ns);
                    foreach (string name in new[] { "Caption", "CatalogName", "ID", "OutlTxt", "Version" }) btg.SetAttribute(name, element.GetAttribute(name));
                    bauteil.AppendChild(btg);
                    foreach (XmlElement part in element.SelectNodes("APR|Var"))
                    {
                        XmlElement copy = response.CreateElement(part.LocalName, ns);
                        foreach (XmlAttribute a in part.Attributes) copy.SetAttribute(a.Name, a.Value);
                        bauteil.AppendChild(copy);
                    }
                    response.DocumentElement.AppendChild(bauteil);
                    break;
                case "SetVariables":
                    foreach (XmlElement v in verb.GetElementsByTagName("Variable", ns)) variables[v.GetAttribute("Name")] = v.GetAttribute("Value");
                    break;
                case "GAEBOut":
                    ResponseData = Gaeb();
                    break;
                default:
                    throw new ArgumentException("Unbekannte Anfrage " + verb.LocalName);
            }
            Response = response.OuterXml;
            return true;
        }

        XmlElement Element(string id) => (XmlElement)data.SelectSingleNode("/DBDBrowser/Bauteil[@ID='" + id.Replace("'", "") + "']");

        string Gaeb()
        {
            var items = element == null ? new List<XmlElement>() : element.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == "Item").ToList();
            string gaeb = items.Count > 0 ? items[0].NamespaceURI : "";
            var doc = new XmlDocument();
            doc.LoadXml("<GAEB xmlns=\"" + gaeb + "\"><Award><BoQ><BoQBody><Itemlist /></BoQBody></BoQ></Award></GAEB>");
            XmlNode list = doc.GetElementsByTagName("Itemlist", gaeb)[0];
            foreach (XmlElement item in items)
            {
                var copy = (XmlElement)doc.ImportNode(item, true);
                XmlNode term = copy.SelectSingleNode(".//*[local-name()='QtyMathTerm']");
                XmlNode qty = copy.SelectSingleNode("*[local-name()='Qty']");
                if (term != null && qty != null)
                {
                    string formula = term.InnerText;
                    foreach (var v in variables.OrderByDescending(v => v.Key.Length)) formula = formula.Replace(v.Key, v.Value);
                    qty.InnerText = Convert.ToDecimal(new DataTable().Compute(formula, ""), CultureInfo.InvariantCulture).ToString("0.###", CultureInfo.InvariantCulture);
                }
                list.AppendChild(copy);
            }
            return doc.OuterXml;
        }
    }
}
