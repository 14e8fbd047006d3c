// Stand-in for the DORLEZA Message Center (DMCCOMINTERFACELib, a COM server) and the DORLEZA engine behind it; a device
// host that cannot be had here. Consumers register a message class with a socket; a producer's message goes to every
// socket registered for its class, framed as the consumers read it (4-byte length, then the text; answered by an 8-byte
// ack). The engine's part: a POS control command is answered with its own document marked processed, sent to the
// consumers of the POS control response class.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;

namespace DMCCOMINTERFACELib
{
    public enum DMCMessageSendStatus
    {
        IDMC_MESSAGE_SEND = 1,
        IDMC_MESSAGE_DELIVERY_ERROR = 2,
    }

    public interface IDMCConsumerObject
    {
        string EXEName { get; set; }
        void Create(string port);
        void GetConsumerErrorCount(ref int apiResult, ref int errorCount);
        void EnumConsumerError(ref int apiResult, int index, ref string errorMessage);
        void RegisterViaSocket(ref int apiResult, string msgClassId, string description, string ip, string port);
        void ExtractMessage(out int returnCode, ref string message, ref string extractedMessage);
    }

    public interface IDMCProducerObject
    {
        void Create(string port);
        void SendMessage(ref int status, string msgClassId, string data, string messageId, int expiration);
        void GetProducerErrorCount(ref int errorType, ref int errorCount);
        void EnumConsumerError(ref int errorType, int index, ref string errorMessage);
    }

    public class DMCConsumerObjectClass : IDMCConsumerObject
    {
        private string _port;
        private readonly List<string> _errors = new List<string>();

        public string EXEName { get; set; }

        public void Create(string port)
        {
            _port = port;
        }

        public void GetConsumerErrorCount(ref int apiResult, ref int errorCount)
        {
            apiResult = 1;
            errorCount = _errors.Count;
        }

        public void EnumConsumerError(ref int apiResult, int index, ref string errorMessage)
        {
            apiResult = 1;
            errorMessage = _errors[index];
        }

        /// <summary>apiResult is 0 when the registration fails (no Create, or a port that is no number).</summary>
        public void RegisterViaSocket(ref int apiResult, string msgClassId, string description, string ip, string port)
        {
            int socketPort;
            if (_port == null || !int.TryParse(port, out socketPort))
            {
                _errors.Add(string.Format("Cannot register {0} ({1}) on {2}:{3}", description, msgClassId, ip, port));
                apiResult = 0;
                return;
            }
            MessageCenter.Register(_port, msgClassId, new IPEndPoint(IPAddress.Parse(ip), socketPort));
            apiResult = 1;
        }

        /// <summary>The message travels without an envelope, so the text is the message.</summary>
        public void ExtractMessage(out int returnCode, ref string message, ref string extractedMessage)
        {
            extractedMessage = message;
            returnCode = 1;
        }
    }

    public class DMCProducerObjectClass : IDMCProducerObject
    {
        private string _port;
        private readonly List<string> _errors = new List<string>();

        public void Create(string port)
        {
            _port = port;
        }

        public void SendMessage(ref int status, string msgClassId, string data, string messageId, int expiration)
        {
            _errors.Clear();
            bool delivered = MessageCenter.Send(_port, msgClassId, data);
            if (msgClassId == MessageCenter.POSControlCommandClass)
                delivered = MessageCenter.Send(_port, MessageCenter.POSControlResponseClass, MessageCenter.Answer(data)) || delivered;
            if (!delivered)
                _errors.Add(string.Format("No consumer registered for message class {0}", msgClassId));
            status = (int)(delivered ? DMCMessageSendStatus.IDMC_MESSAGE_SEND : DMCMessageSendStatus.IDMC_MESSAGE_DELIVERY_ERROR);
        }

        public void GetProducerErrorCount(ref int errorType, ref int errorCount)
        {
            errorCount = _errors.Count;
        }

        public void EnumConsumerError(ref int errorType, int index, ref string errorMessage)
        {
            errorMessage = _errors[index];
        }
    }

    internal static class MessageCenter
    {
        internal const string POSControlCommandClass = "2C9D34FD-9E00-4F6C-9894-3648EAF4C3DE";
        internal const string POSControlResponseClass = "CD8F8CC3-65EB-4AC8-949D-C069B7C0424E";

        private static readonly Dictionary<string, List<IPEndPoint>> Consumers = new Dictionary<string, List<IPEndPoint>>();
        private static readonly BlockingCollection<Tuple<IPEndPoint, string>> Outbox = new BlockingCollection<Tuple<IPEndPoint, string>>();

        static MessageCenter()
        {
            new Thread(Deliver) { IsBackground = true, Name = "DMC stand-in" }.Start();
        }

        internal static void Register(string dmcPort, string msgClassId, IPEndPoint consumer)
        {
            lock (Consumers)
            {
                List<IPEndPoint> list;
                if (!Consumers.TryGetValue(dmcPort + "/" + msgClassId, out list))
                    Consumers.Add(dmcPort + "/" + msgClassId, list = new List<IPEndPoint>());
                if (!list.Contains(consumer))
                    list.Add(consumer);
            }
        }

        /// <summary>Queues the message for every consumer of the class; false when there is none.</summary>
        internal static bool Send(string dmcPort, string msgClassId, string data)
        {
            List<IPEndPoint> list;
            lock (Consumers)
                if (data == null || !Consumers.TryGetValue(dmcPort + "/" + msgClassId, out list))
                    return false;
            foreach (IPEndPoint consumer in list)
                Outbox.Add(Tuple.Create(consumer, data));
            return list.Count > 0;
        }

        /// <summary>The command document with Command/Parameters/Status set to processed; null when it is no POSControl.</summary>
        internal static string Answer(string command)
        {
            var document = new XmlDocument();
            try
            {
                document.LoadXml(command);
            }
            catch (XmlException)
            {
                return null;
            }
            XmlNode commandNode = document.SelectSingleNode("/POSControl/Command");
            if (commandNode == null)
                return null;
            XmlNode parameters = commandNode.SelectSingleNode("Parameters") ?? commandNode.AppendChild(document.CreateElement("Parameters"));
            XmlNode statusNode = parameters.SelectSingleNode("Status") ?? parameters.AppendChild(document.CreateElement("Status"));
            statusNode.InnerText = "processed";
            return document.OuterXml;
        }

        /// <summary>One connection per message, in the order they were sent; a consumer that is gone loses its message.</summary>
        private static void Deliver()
        {
            foreach (Tuple<IPEndPoint, string> message in Outbox.GetConsumingEnumerable())
            {
                try
                {
                    using (var client = new TcpClient())
                    {
                        client.Connect(message.Item1);
                        NetworkStream stream = client.GetStream();
                        byte[] text = Encoding.ASCII.GetBytes(message.Item2);
                        stream.Write(BitConverter.GetBytes(IPAddress.HostToNetworkOrder(text.Length)), 0, 4);
                        stream.Write(text, 0, text.Length);
                        var ack = new byte[8];
                        for (int read = 0, n; read < ack.Length && (n = stream.Read(ack, read, ack.Length - read)) > 0; read += n) { }
                    }
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine("DMC stand-in: message to {0} lost: {1}", message.Item1, ex.Message);
                }
            }
        }
    }
}
