/*
 * Carries one DMC producer error to ErrorEvent handlers: the message class ID, the producer
 * description and the error text. All three are set once in the constructor and exposed read-only.
 */
using System;

namespace Brinofen.DORLEZA.Producer.DMC
{
    public class DorlezaProducerErrorEventArgs : EventArgs
    {
        #region Members

        private string _msgClassGUID;
        private string _Description;
        private string _errorData;

        #endregion

        #region Properties

        public string MsgClassID
        {
            get { return this._msgClassGUID; }
        }

        public string Description
        {
            get { return this._Description; }
        }

        public string ErrorData
        {
            get { return this._errorData; }
        }

        #endregion

        /// <summary>
        /// The values are stored as given without checks, so null or empty strings reach the
        /// properties unchanged.
        /// </summary>
        public DorlezaProducerErrorEventArgs(string msgClassID, string description, string errorData)
        {
            this._msgClassGUID = msgClassID;
            this._Description = description;
            this._errorData = errorData;
        }
    }
}
