/*
 * Starts the DORLEZA POS control response consumer on its own receive port and sends it POS
 * control traffic, then reads tbSessionCommandResponse for a session command. Traffic goes either
 * as a POSControlMessage through the Message Center on port 5123, or as a length-prefixed frame
 * written straight to the consumer's socket. The constructor rewrites tbPOSCommandType and
 * tbPOSCommandSettings with one DayOpen command whose XML is an SOD step. It hooks
 * FinalSuccessEvent to a ManualResetEvent before Start, and the facts wait on that event. Frames
 * are a four-byte big-endian length followed by ASCII XML, and the consumer answers with eight
 * bytes.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Brinofen.BusinessObjects.DORLEZA;
using Brinofen.Configuration;
using Brinofen.DORLEZA.Consumer;
using Brinofen.DORLEZA.Consumer.DMC;
using Brinofen.DORLEZA.Producer;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.DorlezaPOSControl
{
    /// <summary>
    /// 040: a POS command sent through the Message Center stand-in (stubs/Interop.DMCCOMINTERFACELib) and its answer
    /// taken by the POS control response consumer, as the core starts it, into tbSessionCommandResponse through the
    /// SQL stand-in.
    /// </summary>
    public class DorlezaPOSControlTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// The Message Center port is fixed and shared by all instances; only the receive port
        /// changes per instance.
        /// </summary>
        private const int DmcPort = 5123;
        private static int _receivePort = 26000;
        /// <summary>
        /// Interlocked.Increment hands each instance the next port from 26001 upward, so consumers
        /// of different facts, even concurrent ones, do not bind the same port.
        /// </summary>
        private readonly int _port = Interlocked.Increment(ref _receivePort);
        private readonly POSControlResponse _consumer;
        private readonly ManualResetEvent _finalSuccess = new ManualResetEvent(false);

        /// <summary>
        /// This is one SOD step with execution order 1, retry total 1 and a placeholder business
        /// date. The first fact expects the stored command to carry the date it sent in place of
        /// the placeholder.
        /// </summary>
        private const string DayOpenTemplate = @"<MxCommands><Command><Type>SOD</Type><MxProducerType>POSControlCommandMessage</MxProducerType>
  <MxExecutionOrder>1</MxExecutionOrder><MxRetryTotal>1</MxRetryTotal><Parameters><BusinessDate>01/01/2000</BusinessDate></Parameters></Command></MxCommands>";

        public DorlezaPOSControlTests()
        {
            // Clears both tables so that only the DayOpen row below is configured. Settings are
            // deleted before the types they refer to by POSCommandTypeID.
            Execute("DELETE FROM tbPOSCommandSettings; DELETE FROM tbPOSCommandType");
            Execute("INSERT INTO tbPOSCommandType (POSCommandTypeID, Type, Description) VALUES (1, 'DayOpen', 'Day open')");
            Execute("INSERT INTO tbPOSCommandSettings (POSCommandSettingsID, POSCommandTypeID, Description, CommandXML) VALUES (1, 1, 'Day open', @xml)", DayOpenTemplate);
            _consumer = new POSControlResponse(DmcPort, _port, DorlezaConsumerMessageClass.POSControlResponseMessage);
            // The handler is attached before Start, so a final success during startup is not
            // missed.
            _consumer.FinalSuccessEvent += (sender, args) => _finalSuccess.Set();
            _consumer.Start();
            // A fixed half-second pause lets the consumer's listener come up before a fact
            // connects to it.
            Thread.Sleep(500);
        }

        public void Dispose()
        {
            _consumer.Dispose();
        }

        private static void Execute(string sql, string xml = null)
        {
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // Each ';'-separated part runs as its own command over one connection. The @xml
                // parameter is added to every part when given, so xml is only passed with a single
                // statement.
                foreach (var statement in sql.Split(';'))
                {
                    var command = new SqlCommand(statement, connection);
                    if (xml != null)
                        command.Parameters.AddWithValue("@xml", xml);
                    command.ExecuteNonQuery();
                }
            }
        }

        /// <summary>The session command's responses as Status|first 40 characters of the response, in order.</summary>
        private static List<string> Responses(int sessionCommandId)
        {
            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                var command = new SqlCommand("SELECT Status, Response FROM tbSessionCommandResponse WHERE SessionCommandID = @id ORDER BY SessionCommandResponseID", connection);
                command.Parameters.AddWithValue("@id", sessionCommandId);
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(reader[0] + "|" + Convert.ToString(reader[1]));
            }
            return rows;
        }

        private static MxParameterCollection BusinessDate(DateTime day)
        {
            var parameters = new MxParameterCollection();
            parameters.Add(new MxParameter { Name = MxParameterType.BusinessDate, Value2 = day.ToString(LiveLinkPOSCommand.DateTimeFormat) });
            return parameters;
        }

        [Fact]
        public void DayOpen_IsSentWithItsBusinessDate_AndTheEnginesAnswerIsStoredAsCompleted()
        {
            // Session command 41; the using block disposes the message after SendMessage even if
            // the send throws.
            using (var message = new POSControlMessage(DmcPort, MxCommandType.DayOpen, MxCommandSource.Online, 41, BusinessDate(new DateTime(2024, 3, 5))))
                message.SendMessage();

            // Waits up to 15 s for final success, then 300 ms more so that the completed row is
            // stored before it is read. Status 0 is the sent command carrying the requested
            // business date, and status 4 is the processed answer.
            Assert.True(_finalSuccess.WaitOne(15000));
            Thread.Sleep(300);
            var responses = Responses(41);
            Assert.Equal(2, responses.Count);
            Assert.StartsWith("0|", responses[0]);
            Assert.Contains("<BusinessDate>03/05/2024</BusinessDate>", responses[0]);
            Assert.StartsWith("4|", responses[1]);
            Assert.Contains("<Status>processed</Status>", responses[1]);
        }

        [Fact]
        public void FailedStep_IsRetriedThroughTheConfiguredMessageCenterPort_ThenCompletes()
        {
            // A failed answer, delivered to the consumer as the Message Center would.
            Deliver(@"<POSControl><Command><Type>SOD</Type><MxRetryTotal>1</MxRetryTotal><MxProducerType>POSControlCommandMessage</MxProducerType>
  <Parameters><Status>failed</Status></Parameters></Command>
  <MxData><MxMessageID>42</MxMessageID><MxSource>Online</MxSource><MxType>DayOpen</MxType><MxCommands><Command><Type>SOD</Type>
  <MxProducerType>POSControlCommandMessage</MxProducerType><MxExecutionOrder>1</MxExecutionOrder><MxRetryTotal>1</MxRetryTotal></Command></MxCommands></MxData></POSControl>");

            // The failed answer for message 42 has a retry total of 1. The first stored status is
            // expected to be 3, and the last to be 4 once the retried step completes.
            Assert.True(_finalSuccess.WaitOne(15000));
            Thread.Sleep(300);
            var responses = Responses(42);
            Assert.StartsWith("3|", responses[0]);
            Assert.StartsWith("4|", responses[responses.Count - 1]);
        }

        [Fact]
        public void MessageCutShortOfItsLength_IsAcknowledgedAsAFailure()
        {
            // Like Deliver, it connects to the host's first IPv4 address rather than to loopback.
            IPAddress address = Array.Find(Dns.GetHostEntry(Dns.GetHostName()).AddressList, a => a.AddressFamily == AddressFamily.InterNetwork);
            using (var client = new TcpClient())
            {
                client.Connect(address, _port);
                client.ReceiveTimeout = 15000;
                NetworkStream stream = client.GetStream();
                byte[] data = Encoding.ASCII.GetBytes("<POSControl><Command><Type>SOD</Type>");
                // The prefix claims 100 bytes more than are sent, and Shutdown(Send) then ends the
                // stream, so the consumer receives fewer bytes than the length promised.
                stream.Write(BitConverter.GetBytes(IPAddress.HostToNetworkOrder(data.Length + 100)), 0, 4);
                stream.Write(data, 0, data.Length);
                client.Client.Shutdown(SocketShutdown.Send);

                byte[] ack = new byte[8];
                // Reads until all eight acknowledgement bytes arrive or Read returns 0 at the end
                // of the stream. n starts at 1 so the loop is entered, and ReceiveTimeout bounds
                // each wait.
                for (int read = 0, n = 1; read < 8 && n > 0; read += n)
                    n = stream.Read(ack, read, 8 - read);
                // The second four bytes, converted from network order, are expected to be 0, the
                // failure acknowledgement.
                Assert.Equal(0, IPAddress.NetworkToHostOrder(BitConverter.ToInt32(ack, 4)));
            }
        }

        [Fact]
        public void KeepAlive_BeforeStart_DoesNothing()
        {
            // This consumer uses another port and message class and is never started; the fact
            // passes if KeepAlive throws nothing.
            using (var consumer = new POSControlResponse(DmcPort, _port + 1000, DorlezaConsumerMessageClass.RDSDisplayResponseMessage))
                consumer.KeepAlive();
        }

        private void Deliver(string text)
        {
            IPAddress address = Array.Find(Dns.GetHostEntry(Dns.GetHostName()).AddressList, a => a.AddressFamily == AddressFamily.InterNetwork);
            using (var client = new TcpClient())
            {
                client.Connect(address, _port);
                NetworkStream stream = client.GetStream();
                byte[] data = Encoding.ASCII.GetBytes(text);
                // The length prefix here is the exact byte count. Reading the acknowledgement
                // before closing keeps the connection open until the consumer has answered.
                stream.Write(BitConverter.GetBytes(IPAddress.HostToNetworkOrder(data.Length)), 0, 4);
                stream.Write(data, 0, data.Length);
                stream.Read(new byte[8], 0, 8);
            }
        }
    }
}
