using System;

namespace Brinofen.DORLEZA.Consumer.DMC
{
    /// <summary>
    /// Exposes the data associated with an error event raised from a DORLEZA consumer
    /// </summary>
    public class DorlezaConsumerErrorEventArgs : EventArgs
    {
        private String _msgClassGUID;
        private String _description;
        private String _errorData;

        /// <summary>
        /// Gets the ID of the message class
        /// </summary>
        public String MsgClassID
        {
            get { return _msgClassGUID; }
        }

        /// <summary>
        /// Gets a description of the message class
        /// </summary>
        public String Description
        {
            get { return _description; }
        }

        /// <summary>
        /// Gets the error message
        /// </summary>
        public String ErrorData
        {
            get { return _errorData; }
        }

        /// <summary>
        /// Initialises an instance of the class
        /// </summary>
        /// <param name="msgClassID">The ID of the message class</param>
        /// <param name="description">A description of the message class</param>
        /// <param name="errorData">The error message</param>
        public DorlezaConsumerErrorEventArgs(String msgClassID, String description, String errorData)
        {
            _msgClassGUID = msgClassID;
            _description = description;
            _errorData = errorData;
        }
    }

}
