// Stands in for the central server's SignalR 2 hub (LiveLinkHub, at LiveLink's SignalRUrl + "signalr/"), which this machine
// lacks. It serves what the SignalR 2 .NET client asks for over server-sent events: negotiate, connect (and reconnect), start,
// send and abort. Every hub call it receives (SetLease, LiveLinkCommandResponse) goes to the log and is answered with its
// invocation id. Once a connection has called SetLease, the hub pushes to it each line of the commands file (one
// LiveLinkCommandRequest as JSON a line) not pushed before, lines appended later included, one message each, in order.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;
using System.Web.Script.Serialization;

namespace eRetailer
{
    static class Hub
    {
        class Connection
        {
            public volatile bool Leased, Aborted;
            public int Messages;
        }

        static readonly ConcurrentDictionary<string, Connection> Connections = new ConcurrentDictionary<string, Connection>();
        static readonly object CommandsLock = new object();
        static int _pushed;
        const string Json = "application/json";

        public static string CommandsFile;

        public static void Handle(HttpListenerContext context)
        {
            try
            {
                var query = context.Request.QueryString;
                string action = context.Request.Url.Segments.Last();
                Connection connection = query["connectionToken"] == null ? null : Connections.GetOrAdd(query["connectionToken"], _ => new Connection());
                switch (action)
                {
                    case "negotiate":
                        string id = Guid.NewGuid().ToString("N");
                        Program.Reply(context, 200, "{\"Url\":\"" + context.Request.Url.AbsolutePath.Substring(0, context.Request.Url.AbsolutePath.Length - 10)
                            + "\",\"ConnectionToken\":\"" + id + "\",\"ConnectionId\":\"" + id + "\",\"KeepAliveTimeout\":20.0,\"DisconnectTimeout\":30.0,"
                            + "\"ConnectionTimeout\":110.0,\"TryWebSockets\":false,\"ProtocolVersion\":\"" + query["clientProtocol"] + "\","
                            + "\"TransportConnectTimeout\":5.0,\"LongPollDelay\":0.0}", Json);
                        break;
                    case "connect":
                    case "reconnect":
                        if (query["transport"] != "serverSentEvents")
                        {
                            Program.Reply(context, 400, "The hub stand-in serves server-sent events only", "text/plain");
                            break;
                        }
                        Stream(context, connection, action == "connect");
                        break;
                    case "start":
                        Program.Reply(context, 200, "{\"Response\":\"started\"}", Json);
                        break;
                    case "send":
                        string data;
                        using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                            data = HttpUtility.ParseQueryString(reader.ReadToEnd())["data"];
                        var call = (Dictionary<string, object>)new JavaScriptSerializer().DeserializeObject(data);
                        Program.Log((string)call["M"], data);
                        if ((string)call["M"] == "SetLease") connection.Leased = true;
                        Program.Reply(context, 200, "{\"I\":\"" + call["I"] + "\"}", Json);
                        break;
                    case "abort":
                        connection.Aborted = true;
                        Program.Reply(context, 200, "", "text/plain");
                        break;
                    default:
                        Program.Reply(context, 404, "The hub stand-in does not serve " + action, "text/plain");
                        break;
                }
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                try { Program.Reply(context, 500, ex.Message, "text/plain"); } catch (Exception) { }
            }
        }

        // The event stream of one connection: the client waits for the init message (S=1) before it calls start; a keep-alive
        // every 10 s (half the KeepAliveTimeout); the commands once leased. Ends when the client goes or aborts.
        static void Stream(HttpListenerContext context, Connection connection, bool connect)
        {
            context.Response.ContentType = "text/event-stream";
            context.Response.SendChunked = true;
            var writer = new StreamWriter(context.Response.OutputStream, new UTF8Encoding(false)) { AutoFlush = true, NewLine = "\n" };
            try
            {
                Event(writer, "initialized");
                if (connect) Event(writer, "{\"C\":\"0\",\"S\":1,\"M\":[]}");
                for (int tick = 1; !connection.Aborted; tick++)
                {
                    Thread.Sleep(200);
                    string command = connection.Leased ? NextCommand() : null;
                    if (command != null)
                    {
                        Program.Log("LiveLinkCommandRequest", command);
                        Event(writer, "{\"C\":\"" + ++connection.Messages + "\",\"M\":[{\"H\":\"LiveLinkHub\",\"M\":\"LiveLinkCommandRequest\",\"A\":[" + command + "]}]}");
                    }
                    else if (tick % 50 == 0)
                        Event(writer, "{}");
                }
                context.Response.Close();
            }
            catch (Exception ex) when (ex is IOException || ex is HttpListenerException || ex is ObjectDisposedException)
            {
                // the client closed the stream
            }
        }

        static string NextCommand()
        {
            lock (CommandsLock)
            {
                if (CommandsFile == null || !File.Exists(CommandsFile)) return null;
                var lines = File.ReadAllLines(CommandsFile).Where(line => line.Trim().Length > 0).ToArray();
                return _pushed < lines.Length ? lines[_pushed++] : null;
            }
        }

        static void Event(StreamWriter writer, string data)
        {
            writer.Write("data: " + data + "\n\n");
        }
    }
}
