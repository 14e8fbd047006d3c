// Stands in for the central eRetailer server (the SOAP web service behind 009's proxy eRetailer.eRetailer).
// A plain local listener: it answers each operation LiveLink calls with a well-formed reply of the type the
// proxy declares (success, empty lists and data sets, no message waiting) and appends every request to its
// log. It holds no data and makes no decisions. Under /signalr/ it serves the central SignalR hub (Hub.cs).
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Serialization;
using Brinofen.Services.BaseSystem.Polling;

namespace eRetailer
{
    static class Program
    {
        const string SoapNs = "http://schemas.xmlsoap.org/soap/envelope/";

        // Operation (the request element) -> text of its <operation>Result element.
        static readonly Dictionary<string, string> Results = new Dictionary<string, string>
        {
            { "Ping", "true" },
            { "PingEnhanced", "<PingStatus>true</PingStatus><QueueSizeExceeded>0</QueueSizeExceeded>" },
            { "SendPosDataCompressed", Ok() },          // Send_POSData2
            { "SendPosData", Ok() },                    // Send_POSData2 with a DataSet
            { "RetrieveMessage", Ok() },
            { "RetrieveMessageWithDataSet", Ok() },
            { "ListStores", Ok() },                     // RecordCount 0: no stores
            { "GetStore", Ok(DataSetXml("EntityStore")) },
            { "GetUsers", Ok(DataSetXml("Users")) },
            { "ValidateStoreNumber", Ok(Compressed("SimpleEntityList")) },
            { "AutoActivateStore", Ok() },
            { "ValidateTimeBandit", Ok(Compressed("ArrayOfTimePunchValidationResult")) },
            { "AttemptTimePunchOverride", Ok(Compressed("TimePunchOverrideResult")) },
            { "AttemptTimePunchOverrideZkServer", Ok(Compressed("TimePunchOverrideResult")) },
            { "GetiPOSProducts", Ok(Compressed("ProductList")) },
            { "GetiPOSStaff", Ok(Compressed("StaffList")) },
            { "SaveTrafficData", Ok() },
            { "SendLiveData", Ok() },
            { "SaveFutureOrdersData", Ok() },
            { "UpdateUserFingerprint", Ok() },
            { "ImportDataSet", Ok() },
            { "ImportDataFile", Ok() },
            { "GetOfflineCashupSettings", Ok() },
            { "GetOfflineCashupInfo", Ok() },
            { "GetOfflineCashupInfoByID", Ok() },
            { "SendOfflineCashupInfo", Ok() },
        };

        static string _log;
        static string _clientCode = "";
        static string _securityCode = "";
        static readonly object LogLock = new object();

        static void Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: eRetailer.exe <port> <log-file> [<client-code> <security-code> [<hub-commands-file>]]");
                Environment.Exit(2);
            }
            _log = args[1];
            if (args.Length >= 4)
            {
                _clientCode = args[2];
                _securityCode = args[3];
            }
            if (args.Length >= 5)
                Hub.CommandsFile = args[4];
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + int.Parse(args[0]) + "/");
            listener.Start();
            Console.WriteLine("eRetailer stand-in listening on http://127.0.0.1:{0}/", args[0]);
            while (true)
            {
                var context = listener.GetContext();
                if (context.Request.Url.AbsolutePath.StartsWith("/signalr/"))
                {
                    ThreadPool.QueueUserWorkItem(_ => Hub.Handle(context));    // an event stream stays open
                    continue;
                }
                try
                {
                    Handle(context);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex);
                    Reply(context, 500, Envelope("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>"
                        + Escape(ex.Message) + "</faultstring></soap:Fault>"));
                }
            }
        }

        static void Handle(HttpListenerContext context)
        {
            string body;
            using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                body = reader.ReadToEnd();
            if (context.Request.HttpMethod != "POST")
            {
                Reply(context, 200, "eRetailer stand-in", "text/plain");
                return;
            }
            var doc = new XmlDocument();
            doc.LoadXml(body);
            var request = (XmlElement)doc.GetElementsByTagName("Body", SoapNs)[0].SelectSingleNode("*");
            string op = request.LocalName;
            Log(op, request.OuterXml);

            string result;
            if (op == "RequestLease")
                result = Lease(request);
            else if (!Results.TryGetValue(op, out result))
            {
                Reply(context, 500, Envelope("<soap:Fault><faultcode>soap:Client</faultcode><faultstring>The eRetailer stand-in does not answer "
                    + op + "</faultstring></soap:Fault>"));
                return;
            }
            Reply(context, 200, Envelope("<" + op + "Response xmlns=\"" + request.NamespaceURI + "\"><" + op + "Result>"
                + result + "</" + op + "Result></" + op + "Response>"));
        }

        // RequestLease: accepts any challenge and grants a lease of 60 minutes, flow settings left as they are
        // (zeros), with the session key that answers the challenge.
        static string Lease(XmlElement request)
        {
            string challenge = request["Challenge"] != null ? request["Challenge"].InnerText : "";
            return "<ResponseCode>Success</ResponseCode><ResponseFlow>"
                + "<int>0</int><int>0</int><int>0</int><int>0</int><int>0</int><int>0</int></ResponseFlow>"
                + "<ResponseMessageWaiting>false</ResponseMessageWaiting><ResponseNumber>60</ResponseNumber><ResponseString>"
                + Escape(SessionKey(challenge)) + "</ResponseString>";
        }

        // The answer to the challenge, computed by the program's own Polling (021) with the client and security
        // codes LiveLink is configured with: the digit of the LiveLink service, then the challenge's response.
        static string SessionKey(string challenge)
        {
            return ((int)SessionServiceType.LiveLink).ToString() + Polling.ChallengeResponse(challenge, _clientCode, _securityCode);
        }

        static string Ok(string data = "")
        {
            return "<ResponseCode>Success</ResponseCode>" + data + "<ResponseMessageWaiting>false</ResponseMessageWaiting>";
        }

        // An empty DataSet holding one empty table, as the callers read ResponseData.Tables(name).
        static string DataSetXml(string table)
        {
            var ds = new DataSet();
            ds.Tables.Add(table);
            var text = new StringBuilder();
            using (var writer = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                writer.WriteStartElement("ResponseData");
                ((IXmlSerializable)ds).WriteXml(writer);    // the schema and a diffgram, as the proxy reads a DataSet
                writer.WriteEndElement();
            }
            return text.ToString();
        }

        // An empty list: its XML root element, GZip-compressed, as the callers' Deserialise methods read it.
        static string Compressed(string root)
        {
            var bytes = new MemoryStream();
            using (var gzip = new GZipStream(bytes, CompressionMode.Compress))
            {
                var xml = Encoding.UTF8.GetBytes("<?xml version=\"1.0\"?><" + root + " />");
                gzip.Write(xml, 0, xml.Length);
            }
            return "<ResponseCompressedData>" + Convert.ToBase64String(bytes.ToArray()) + "</ResponseCompressedData>";
        }

        static string Envelope(string body)
        {
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"" + SoapNs + "\""
                + " xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">"
                + "<soap:Body>" + body + "</soap:Body></soap:Envelope>";
        }

        static string Escape(string text)
        {
            return System.Security.SecurityElement.Escape(text);
        }

        internal static void Log(string op, string text)
        {
            lock (LogLock)
                File.AppendAllText(_log, DateTime.Now.ToString("o") + "\t" + op + "\t" + text + Environment.NewLine);
        }

        internal static void Reply(HttpListenerContext context, int status, string text, string type = "text/xml")
        {
            var bytes = new UTF8Encoding(false).GetBytes(text);
            context.Response.StatusCode = status;
            context.Response.ContentType = type + "; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }
    }
}
