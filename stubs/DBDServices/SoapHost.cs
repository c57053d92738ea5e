// Stand-in servers for the DBD catalogue web services (STLB-Bau online, DBD-BIM, STLB-Bau SBO): the
// outside services cannot be had, so each stand-in answers the operations the clients call, over
// HTTP on this machine, from a small data file that the run supplies. This file is the common part:
// an HTTP listener that hands SOAP calls and plain page requests to the service.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml;

namespace DBDServices
{
    public abstract class SoapHost : IDisposable
    {
        protected const string SoapEnvelope = "http://schemas.xmlsoap.org/soap/envelope/";
        const string Xsi = "http://www.w3.org/2001/XMLSchema-instance";

        readonly HttpListener listener = new HttpListener();
        readonly Thread worker;
        protected readonly XmlDocument Data = new XmlDocument();

        /// <summary>Base address, ending in "/", that the service hands out in its URLs.</summary>
        public string BaseUrl { get; }

        /// <summary>Every operation called, in order ("Login", "GAEBIn" ...), for the host to look at.</summary>
        public List<string> Calls { get; } = new List<string>();

        protected SoapHost(string baseUrl, string dataFile)
        {
            BaseUrl = baseUrl.EndsWith("/") ? baseUrl : baseUrl + "/";
            Data.Load(dataFile);
            listener.Prefixes.Add(BaseUrl);
            listener.Start();
            worker = new Thread(Serve) { IsBackground = true };
            worker.Start();
        }

        /// <summary>The SOAP namespace of the operations and their results.</summary>
        protected abstract string Namespace { get; }

        /// <summary>Answers one operation: the children of the response element, or a SoapFault.</summary>
        protected abstract void Operation(string name, XmlElement request, XmlWriter response);

        /// <summary>Answers a plain GET or POST that is not a SOAP call (pages, uploads, downloads).</summary>
        protected virtual string Page(HttpListenerRequest request, string body, out string contentType)
        {
            contentType = "text/plain";
            return null;
        }

        void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); }
                catch (Exception) { return; }
                try { Answer(context); }
                catch (Exception ex) { Send(context.Response, 500, "text/plain", ex.Message); }
            }
        }

        void Answer(HttpListenerContext context)
        {
            string body;
            using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8)) body = reader.ReadToEnd();
            bool soap = context.Request.HttpMethod == "POST" && body.Contains(SoapEnvelope);
            if (!soap)
            {
                string page = Page(context.Request, body, out string contentType);
                if (page == null) Send(context.Response, 404, "text/plain", "not found");
                else Send(context.Response, 200, contentType, page);
                return;
            }
            var envelope = new XmlDocument();
            envelope.LoadXml(body);
            var ns = new XmlNamespaceManager(envelope.NameTable);
            ns.AddNamespace("s", SoapEnvelope);
            var request = (XmlElement)envelope.SelectSingleNode("/s:Envelope/s:Body/*", ns);
            lock (Calls) Calls.Add(request.LocalName);
            var text = new StringBuilder();
            int status = 200;
            using (XmlWriter w = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                w.WriteStartElement("s", "Envelope", SoapEnvelope);
                w.WriteAttributeString("xmlns", "xsi", null, Xsi);
                w.WriteStartElement("s", "Body", SoapEnvelope);
                var inner = new StringBuilder();
                try
                {
                    using (XmlWriter r = XmlWriter.Create(inner, new XmlWriterSettings { OmitXmlDeclaration = true, ConformanceLevel = ConformanceLevel.Fragment }))
                    {
                        r.WriteStartElement(request.LocalName + "Response", Namespace);
                        lock (Data) Operation(request.LocalName, request, r);
                        r.WriteEndElement();
                    }
                    w.WriteRaw(inner.ToString());
                }
                catch (SoapFault fault)
                {
                    status = 500;
                    w.WriteStartElement("s", "Fault", SoapEnvelope);
                    w.WriteElementString("faultcode", "s:Server");
                    w.WriteElementString("faultstring", fault.Message);
                    w.WriteEndElement();
                }
                w.WriteEndElement();
                w.WriteEndElement();
            }
            Send(context.Response, status, "text/xml; charset=utf-8", text.ToString());
        }

        static void Send(HttpListenerResponse response, int status, string contentType, string text)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(text);
            response.StatusCode = status;
            response.KeepAlive = false;
            response.ContentType = contentType;
            response.ContentLength64 = bytes.Length;
            response.OutputStream.Write(bytes, 0, bytes.Length);
            response.Close();
        }

        /// <summary>The text of the request's child element with this local name ("" if absent).</summary>
        protected static string Arg(XmlElement request, string name)
        {
            foreach (XmlNode child in request.ChildNodes)
                if (child is XmlElement e && e.LocalName == name) return e.InnerText;
            return "";
        }

        protected static XmlElement ArgElement(XmlElement request, string name)
        {
            foreach (XmlNode child in request.ChildNodes)
                if (child is XmlElement e && e.LocalName == name) return e;
            return null;
        }

        public void Dispose()
        {
            listener.Close();
        }
    }

    /// <summary>Ends an operation with a SOAP fault carrying this message.</summary>
    public class SoapFault : Exception
    {
        public SoapFault(string message) : base(message) { }
    }
}
