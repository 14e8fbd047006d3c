// Stands in for the ACTAtek fingerprint clock (a device on the LAN) and its SOAP service at /cgi-bin/rpcrouter:
// the three operations 031's client calls. login checks the user and password it was started with and opens a
// session; getLogs answers the clock logs of a CSV file the run supplies (logID,userID,yyyy-MM-dd HH:mm:ss,IN|OUT),
// those of the asked trigger and, when given, inside from..to; logout closes the session. Every request is logged.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml;

namespace ACTAtek
{
    static class Program
    {
        const string SoapNs = "http://schemas.xmlsoap.org/soap/envelope/";
        static string _logs, _log, _user = "", _password = "";
        static readonly HashSet<long> Sessions = new HashSet<long>();
        static long _lastSession;

        static void Main(string[] args)
        {
            if (args.Length < 3)
            {
                Console.Error.WriteLine("usage: ACTAtek.exe <port> <clock-logs.csv> <request-log> [<user> <password>]");
                Environment.Exit(2);
            }
            _logs = args[1];
            _log = args[2];
            if (args.Length >= 5)
            {
                _user = args[3];
                _password = args[4];
            }
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + int.Parse(args[0]) + "/");
            listener.Start();
            Console.WriteLine("ACTAtek stand-in listening on http://127.0.0.1:{0}/cgi-bin/rpcrouter", args[0]);
            while (true)
            {
                var context = listener.GetContext();
                try
                {
                    Handle(context);
                }
                catch (Exception ex)
                {
                    Reply(context, 500, "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" + System.Security.SecurityElement.Escape(ex.Message) + "</faultstring></soap:Fault>");
                }
            }
        }

        static void Handle(HttpListenerContext context)
        {
            var doc = new XmlDocument();
            using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                doc.LoadXml(reader.ReadToEnd());
            var request = (XmlElement)doc.GetElementsByTagName("Body", SoapNs)[0].SelectSingleNode("*");
            string op = request.LocalName, ns = request.NamespaceURI;
            File.AppendAllText(_log, DateTime.Now.ToString("o") + "\t" + op + "\t" + request.OuterXml + Environment.NewLine);

            string result = "";
            switch (op)
            {
                case "login":
                    if (Child(request, "userID") != _user || Child(request, "password") != _password)
                        throw new InvalidOperationException("login refused");
                    Sessions.Add(++_lastSession);
                    result = "<sessionID>" + _lastSession + "</sessionID>";
                    break;
                case "getLogs":
                    if (!Sessions.Contains(long.Parse(Child(request, "sessionID"))))
                        throw new InvalidOperationException("no such session");
                    result = string.Concat(Logs(request.ChildNodes.OfType<XmlElement>().First(e => e.LocalName == "criteria")).Select(l =>
                        "<log><logID>" + l[0] + "</logID><userID>" + System.Security.SecurityElement.Escape(l[1]) + "</userID><timestamp>"
                        + DateTime.Parse(l[2], CultureInfo.InvariantCulture).ToString("yyyy-MM-ddTHH:mm:ss") + "</timestamp><trigger>" + l[3] + "</trigger></log>"));
                    break;
                case "logout":
                    Sessions.Remove(long.Parse(Child(request, "sessionID")));
                    break;
                default:
                    throw new InvalidOperationException("the ACTAtek stand-in does not answer " + op);
            }
            Reply(context, 200, "<" + op + "Response xmlns=\"" + ns + "\">" + result + "</" + op + "Response>");
        }

        // The lines of the clock log file that fit the criteria: trigger, and from/to where the caller sent them.
        static IEnumerable<string[]> Logs(XmlElement criteria)
        {
            string trigger = Child(criteria, "trigger"), from = Child(criteria, "from"), to = Child(criteria, "to");
            foreach (var line in File.ReadAllLines(_logs).Where(l => l.Trim().Length > 0))
            {
                var fields = line.Split(',').Select(f => f.Trim()).ToArray();
                var time = DateTime.Parse(fields[2], CultureInfo.InvariantCulture);
                if (trigger != null && fields[3] != trigger) continue;
                if (from != null && time < XmlConvert.ToDateTime(from, XmlDateTimeSerializationMode.Unspecified)) continue;
                if (to != null && time > XmlConvert.ToDateTime(to, XmlDateTimeSerializationMode.Unspecified)) continue;
                yield return fields;
            }
        }

        static string Child(XmlElement parent, string name)
        {
            var child = parent.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == name);
            return child == null ? null : child.InnerText;
        }

        static void Reply(HttpListenerContext context, int status, string body)
        {
            var bytes = new UTF8Encoding(false).GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"" + SoapNs + "\"><soap:Body>" + body + "</soap:Body></soap:Envelope>");
            context.Response.StatusCode = status;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }
    }
}
