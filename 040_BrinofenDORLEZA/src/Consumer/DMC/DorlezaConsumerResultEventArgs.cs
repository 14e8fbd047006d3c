using System;

namespace Brinofen.DORLEZA.Consumer.DMC
{
    /// <summary>
    /// Exposes the data associated with a result event raised from a DORLEZA consumer
    /// </summary>
    public class DorlezaConsumerResultEventArgs : EventArgs
    {
        private const String _cdataReplaceSearch = " ] ]>";
        private const String _cdataReplaceValue = "]]>";
        private String _msgClassGUID;
        private String _description;
        private String _messageData;
        private String _extractedMessageData;

        /// <summary>
        /// Gets the ID of the message class
        /// </summary>
        public String MsgClassID
        {
            get { return _msgClassGUID; }
        }

        /// <summary>
        /// Gets the description of the message class
        /// </summary>
        public String Description
        {
            get { return _description; }
        }

        /// <summary>
        /// Gets the raw message returned in the result event
        /// </summary>
        public String MesssageData
        {
            get { return _messageData; }
        }

        /// <summary>
        /// Gets the raw message with Dynamic Control headers removed.
        /// </summary>
        public String ExtractedMessageData
        {
            get { return _extractedMessageData; }
        }

        /// <summary>
        /// Initialises an instance of the class
        /// </summary>
        /// <param name="msgClassID">The ID of the message class</param>
        /// <param name="description">The description of the message class</param>
        /// <param name="messageData">The raw message data returned in the result event</param>
        /// <param name="extractedMessageData">The raw message data with Dynamic Control headers removed</param>
        public DorlezaConsumerResultEventArgs(String msgClassID, String description, String messageData, String extractedMessageData)
        {
            _msgClassGUID = msgClassID;
            _description = description;
            _messageData = messageData;
            _extractedMessageData = extractedMessageData;

            if(_messageData.Contains(_cdataReplaceSearch))
            {
                _messageData = _messageData.Replace(_cdataReplaceSearch, _cdataReplaceValue);
            }
            if(_extractedMessageData.Contains(_cdataReplaceSearch))
            {
                _extractedMessageData = _extractedMessageData.Replace(_cdataReplaceSearch, _cdataReplaceValue);
            }
        }
    }

}
