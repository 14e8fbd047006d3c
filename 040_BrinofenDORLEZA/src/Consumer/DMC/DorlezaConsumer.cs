/*
 * Runs a blocking TCP server on the host's first IPv4 address, or on its first address of any
 * family when it has no IPv4 address. The server takes one client at a time and reads
 * length-prefixed ASCII messages. It hands each message to ResultEvent subscribers along with the
 * text returned by the DMC consumer object's ExtractMessage, then replies with an 8-byte
 * acknowledgement. StartListener holds the calling thread until StopListener signals the shared
 * AutoResetEvent. Both the accept loop and the per-client loop wait on that event for up to a
 * second at a time, and the per-client loop sets _stop so the outer loop ends too. _messageData
 * carries the text from ReadMessage to DeliverResult and is reset for each connection.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

using DMCCOMINTERFACELib;

using RENVATEC.Utilities;

namespace Brinofen.DORLEZA.Consumer.DMC
{
    class DorlezaConsumer : IDisposable
    {
        #region Events declarations
        /// <summary>
        /// Raised once for each message read successfully, before the success acknowledgement is
        /// written, so a slow subscriber delays the reply to the client.
        /// </summary>
        public event DorlezaConsumerResultEventHandler ResultEvent;
        /// <summary>
        /// Raised from StartListener's finally block, both on a normal stop and after a logged
        /// exception.
        /// </summary>
        public event EventHandler ServerStoppedEvent;
        public event EventHandler ConnectedEvent;
        /// <summary>
        /// Raised from AcceptConnection's finally block for each accept attempt, including one
        /// where AcceptTcpClient itself threw.
        /// </summary>
        public event EventHandler DisconnectedEvent;
        #endregion

        #region Member Declarations
        /// <summary>
        /// May be null; ExtractMessage then returns its input unchanged.
        /// </summary>
        private IDMCConsumerObject _dmcConsumer;
        private String _msgClassGUID;
        private String _description;
        private Int32 _port;
        private TcpListener _listener;
        private IPAddress _ip;
        /// <summary>
        /// How long each wait on _stopEvent blocks, so a stop request is noticed within about a
        /// second while idle.
        /// </summary>
        private TimeSpan _waitEventTimeOut;
        /// <summary>
        /// Auto-reset: a single successful WaitOne consumes a Set, so only one of the two loops
        /// ever sees a given stop signal.
        /// </summary>
        private AutoResetEvent _stopEvent;
        /// <summary>
        /// Written on the listener thread by both loops; StartListener clears it before binding.
        /// </summary>
        private Boolean _stop;
        private const Int32 _messageLengthSize = 4;
        /// <summary>
        /// Status values written as the second four bytes of the acknowledgement.
        /// </summary>
        private const Int32 _messageAckSuccess = 1;
        private const Int32 _messageAckFailure = 0;
        private const Int32 _messageAckLengthSize = 4;
        /// <summary>
        /// Length field plus status field: 4 + 4 bytes.
        /// </summary>
        private const Int32 _messageAckTotalSize = 8;
        /// <summary>
        /// Last message read on the current connection; DeliverResult reads it right after
        /// ReadMessage returns true.
        /// </summary>
        private String _messageData;
        #endregion

        #region Constructors and destructors
        /// <summary>
        /// The bind address is resolved here through DNS, so a DNS failure throws from the
        /// constructor rather than from StartListener.
        /// </summary>
        public DorlezaConsumer(IDMCConsumerObject dmcConsumer, String msgClassGUID, String description, Int32 port)
        {
            _dmcConsumer = dmcConsumer;
            _msgClassGUID = msgClassGUID;
            _description = description;
            _port = port;
            _ip = GetLocalIPAddress();
            _waitEventTimeOut = new TimeSpan(0, 0, 1);
            _stopEvent = new AutoResetEvent(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Detaches every ResultEvent and ServerStoppedEvent subscriber; iterating over the array
        /// from GetInvocationList lets handlers be removed inside the loop.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (ResultEvent != null)
            {
                foreach (DorlezaConsumerResultEventHandler listener in ResultEvent.GetInvocationList())
                {
                    ResultEvent -= listener;
                }
            }

            if (ServerStoppedEvent != null)
            {
                foreach (EventHandler listener in ServerStoppedEvent.GetInvocationList())
                {
                    ServerStoppedEvent -= listener;
                }
            }
        }

        ~DorlezaConsumer()
        {
            Dispose(false);
        }
        #endregion

        #region Properties
        public String IP
        {
            get
            {
                return _ip.ToString();
            }

        }
        
        public Int32 Port
        {
            get
            {
                return _port;
            }
        }

        public String MsgClassID
        {
            get
            {
                return _msgClassGUID;
            }
        }

        public String Description
        {
            get
            {
                return _description;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Blocks the calling thread: binds, then alternates between waiting up to a second on the
        /// stop event and serving one pending client, until a stop is seen. Bind and accept
        /// exceptions are logged, not thrown.
        /// </summary>
        public void StartListener()
        {
            try
            {
                _stop = false;
                _listener = new TcpListener(_ip, _port);
                _listener.Start();

                while (_stop == false)
                {
                    // Pending checks for a waiting client without blocking in AcceptTcpClient, so
                    // the stop event keeps being polled.
                    if (_listener.Pending() == false)
                    {
                        if (_stopEvent.WaitOne(_waitEventTimeOut, false) == true)
                        {
                            _stop = true;
                        }
                    }
                    else
                    {
                        // Returns only when that client disconnects, a stop is signalled or an
                        // error occurs; no other client is accepted meanwhile.
                        AcceptConnection();
                    }
                }

                _listener.Stop();
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Exception occurred starting DORLEZA consumer listener ({0}). Exception: {1}", _msgClassGUID, ex.ToString());
            }
            finally
            {
                RaiseServerStoppedEvent();
            }
        }

        /// <summary>
        /// Only signals; the listener thread itself stops the TcpListener and raises
        /// ServerStoppedEvent. Before StartListener has created the listener, this returns without
        /// storing a signal.
        /// </summary>
        public void StopListener()
        {
            if (_listener == null)
            {
                return;
            }

            _stopEvent.Set();
        }

        /// <summary>
        /// Returns the text the DMC consumer object writes to its extracted-message argument, or
        /// the input itself when no object was supplied.
        /// </summary>
        public String ExtractMessage(String message)
        {
            if(_dmcConsumer == null)
            {
                return message;
            }
            Int32 returnCode;
            String extractedMessage = String.Empty;
            _dmcConsumer.ExtractMessage(out returnCode, ref message, ref extractedMessage);
            return extractedMessage;
        }
        #endregion

        #region Private methods
        /// <summary>
        /// Serves a single client until it goes away or a stop is requested. A message that
        /// ReadMessage rejects gets a failure ack; any other message is delivered to ResultEvent
        /// and then acknowledged as a success.
        /// </summary>
        private void AcceptConnection()
        {
            TcpClient client = null;
            _messageData = String.Empty;
            try
            {
                client = _listener.AcceptTcpClient();
                // Get a stream object for reading and writing
                NetworkStream clientStream = client.GetStream();
                RaiseConnected();
                while (client.Connected == true)
                {
                    // Check if data available
                    if (clientStream.DataAvailable == false)
                    {
                        // This wait also paces the loop: on an idle connection, a message that has
                        // just arrived may be read up to about a second later. A stop seen here
                        // must set _stop itself, because the auto-reset signal is now consumed and
                        // StartListener's wait will not see it.
                        if (_stopEvent.WaitOne(_waitEventTimeOut, false) == true)
                        {
                            _stop = true;
                            break;
                        }
                        // See if poll returns true with no available data => client has disconnected
                        if (client.Client.Poll(1, SelectMode.SelectRead) == true && clientStream.DataAvailable == false)
                        {
                            CloseClient(client);
                            break;
                        }
                        else
                        {
                            continue;
                        }
                    }

                    // A rejected frame is answered with status 0, and the connection stays open
                    // for the next one.
                    if (ReadMessage(clientStream) == false)
                    {
                        AcknowledgeMessage(clientStream, _messageAckFailure);
                        continue;
                    }
                    // The client gets status 1 only after every ResultEvent subscriber has
                    // returned; subscriber exceptions do not change the status.
                    DeliverResult();
                    AcknowledgeMessage(clientStream, _messageAckSuccess);
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Exception occurred during connection attempt in DORLEZA consumer ({0}). Exception: {1}", _msgClassGUID, ex.ToString());
            }
            finally
            {
                // Covers the stop and exception exits, where the loop left without closing the
                // client.
                if (client != null && client.Connected == true)
                {
                    CloseClient(client);
                }
                RaiseDisconnected();
            }
        }

        /// <summary>
        /// Reads one frame: a 4-byte big-endian length, then exactly that many bytes, decoded as
        /// ASCII into _messageData. Returns false on a short header, a negative length or a stream
        /// that ends early; a zero length yields an empty string and still returns true.
        /// </summary>
        private Boolean ReadMessage(NetworkStream clientStream)
        {
            const Int32 messageSizeLength = 4;
            Byte[] size = new Byte[messageSizeLength];
            // The header comes from a single Read call, so all four bytes must arrive in that one
            // read or the frame is rejected.
            Int32 messageReadLength = clientStream.Read(size, 0, messageSizeLength);
            if (messageReadLength != messageSizeLength)
            {
                MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Dorleza Consumer error occured when reading message. Read length:[{0}] differs from expected read length:[{1}]", messageReadLength, messageSizeLength);
                return false;
            }

            // Header bytes 00 00 01 00 give 256 on either host byte order.
            Int32 messageSize = IPAddress.NetworkToHostOrder(BitConverter.ToInt32(size, 0));
            if (messageSize < 0)
            {
                MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Dorleza Consumer ({0}). Message size is negative:[{1}] not attempting to read message.", _msgClassGUID, messageSize);
                return false;
            }
            MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Dorleza Consumer ({0}). Reading message of size:[{1}]", _msgClassGUID, messageSize);

            // We don't want blank characters in the data so only the bytes actually read are kept in the message data buffer.
            const Int32 messageBlockSize = 8192;
            using (MemoryStream messageData = new MemoryStream())
            {
                // The buffer is at most 8192 bytes: a 20000-byte message is read as at most 8192,
                // 8192 and 3616 bytes, and any Read may return fewer. A zero length gives an empty
                // buffer and skips the loop.
                Byte[] messageBlock = new Byte[Math.Min(messageSize, messageBlockSize)];
                Int32 totalReadLength = 0;
                while (totalReadLength < messageSize)
                {
                    messageReadLength = clientStream.Read(messageBlock, 0, Math.Min(messageBlock.Length, messageSize - totalReadLength));
                    // Zero means the peer closed the stream; the length check below then rejects
                    // the frame.
                    if (messageReadLength <= 0)
                    {
                        break;
                    }
                    messageData.Write(messageBlock, 0, messageReadLength);
                    totalReadLength += messageReadLength;
                }
                if (totalReadLength != messageSize)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Dorleza Consumer error occured when reading message. Message block read length:[{0}] differs from expected read length:[{1}]", totalReadLength, messageSize);
                    return false;
                }

                // ASCII decoding turns every byte above 127 into '?'.
                _messageData = System.Text.Encoding.ASCII.GetString(messageData.ToArray());
            }
            // An empty message is only logged as an error; it is still delivered and acknowledged
            // as a success.
            if (String.IsNullOrEmpty(_messageData) == true)
            {
                MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Read empty response message in Dorleza Consumer ({0})", _msgClassGUID);
            }
            else
            {
                MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Successfully read message in Dorleza Consumer ({0})", _msgClassGUID);
            }
           
            return true;
        }

        /// <summary>
        /// Writes a big-endian length of 4 followed by the big-endian status, so a success sends 00
        /// 00 00 04 00 00 00 01.
        /// </summary>
        private void AcknowledgeMessage(NetworkStream clientStream, Int32 messageStatus)
        {
            MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Acknowledging message in Dorleza Consumer ({0}). Status:[{1}]", _msgClassGUID, messageStatus);

            Byte[] ackMessageHeader = new Byte[_messageAckTotalSize];
            Array.Copy(BitConverter.GetBytes(IPAddress.HostToNetworkOrder(_messageAckLengthSize)), ackMessageHeader, _messageAckLengthSize);
            Array.Copy(BitConverter.GetBytes(IPAddress.HostToNetworkOrder(messageStatus)), 0, ackMessageHeader, _messageAckLengthSize, _messageAckLengthSize);
            clientStream.Write(ackMessageHeader, 0, _messageAckTotalSize);
        }

        /// <summary>
        /// Closes the underlying socket, then the TcpClient, which also releases its stream.
        /// </summary>
        private void CloseClient(TcpClient client)
        {
            client.Client.Close();
            client.Close();
        }

        /// <summary>
        /// Compares each address family by enum name, case-insensitively. Returns the first
        /// InterNetwork (IPv4) address, else the first address listed, or null when DNS lists none.
        /// </summary>
        private IPAddress GetLocalIPAddress()
        {
            IPHostEntry hostEntry = Dns.GetHostEntry(Dns.GetHostName());
            if (hostEntry.AddressList == null || hostEntry.AddressList.Length == 0)
            {
                return null;
            }

            for (Int32 i = 0; i < hostEntry.AddressList.Length; i++)
            {
                if (string.Compare(hostEntry.AddressList[i].AddressFamily.ToString(), "InterNetwork", StringComparison.OrdinalIgnoreCase) == 0)
                {
                    return hostEntry.AddressList[i];
                }
            }

            return hostEntry.AddressList[0];
        }

        /// <summary>
        /// Builds no event args and makes no ExtractMessage call when there are no subscribers.
        /// Each subscriber runs in its own try block, so one that throws does not stop the rest.
        /// </summary>
        private void DeliverResult()
        {
            if (ResultEvent == null)
            {
                return;
            }

            // The args constructor replaces " ] ]>" with "]]>" in both the raw text and the
            // extracted text.
            DorlezaConsumerResultEventArgs e = new DorlezaConsumerResultEventArgs(_msgClassGUID, _description, _messageData, ExtractMessage(_messageData));

            foreach (DorlezaConsumerResultEventHandler listener in ResultEvent.GetInvocationList())
            {
                try
                {
                    listener(this, e);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Exception occurred delivering result from Dorleza Consumer ({0}). Exception: {1}", _msgClassGUID, ex.ToString());
                }
            }
        }

        /// <summary>
        /// This method and the two Raise methods below call each subscriber separately and log its
        /// exception, so a failing handler never reaches the listener loops.
        /// </summary>
        private void RaiseServerStoppedEvent()
        {
            if (this.ServerStoppedEvent == null)
            {
                return;
            }

            foreach (EventHandler listener in ServerStoppedEvent.GetInvocationList())
            {
                try
                {
                    listener(this, EventArgs.Empty);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Exception occurred delivering server stopped event from Dorleza Consumer ({0}). Exception: {1}", _msgClassGUID, ex.ToString());
                }
            }
        }

        private void RaiseConnected()
        {
            if (this.ConnectedEvent == null)
            {
                return;
            }

            foreach (EventHandler listener in ConnectedEvent.GetInvocationList())
            {
                try
                {
                    listener(this, EventArgs.Empty);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Exception occurred delivering server connected event from Dorleza Consumer ({0}). Exception: {1}", _msgClassGUID, ex.ToString());
                }
            }
        }

        private void RaiseDisconnected()
        {
            if (this.DisconnectedEvent == null)
            {
                return;
            }

            foreach (EventHandler listener in DisconnectedEvent.GetInvocationList())
            {
                try
                {
                    listener(this, EventArgs.Empty);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Exception occurred delivering server disconnected event from Dorleza Consumer ({0}). Exception: {1}", _msgClassGUID, ex.ToString());
                }
            }
        }
        #endregion
    }
}
