/*
 * Builds XML-RPC request text for a report server. CreateXML base64-encodes a small parameter
 * document into a methodCall named after an XMLRequestType member, and _postHeaderFormat supplies
 * the HTTP/1.0 POST header for such a body. The enums name numeric response and error codes.
 */
using System;
using System.Net.Sockets;

namespace Brinofen.NewPOS
{
	class XmlRPC
	{
		#region Const/Enums

		/// <summary>
		/// Placeholders are {0} path, {1} User-Agent, {2} Host and {3} body length; the string ends
		/// after Content-length with no line break.
		/// </summary>
		const string _postHeaderFormat = "POST /{0} HTTP/1.0\r\n" +
								   "User-Agent: {1}\r\n" +
								   "Host: {2}\r\n" +
								   "Content-Type: text/xml\r\n" +
								   "Content-length: {3}";

		const string _requestTypeUpload = "Upload";
		const string _requestTypeRequest = "Request";

		const string _xmlFormat = "<?xml version=\"1.0\" encoding=\"ISO-8859-1\"?>\r\n" +
									"                                            <methodCall>\r\n" +
									"                                            <methodName>{0}</methodName>\r\n" +
									"                                              <params>\r\n" +
									"                                                  <param>\r\n" +
									"                                                      <value><string>{1}</string></value>\r\n" +
									"                                                  </param>\r\n" +
									"                                                  <param>\r\n" +
									"                                                      <value><string>ID={2}</string></value>\r\n" +
									"                                                  </param>\r\n" +
									"                                                  <param>\r\n" +
									"                                                      <value><base64>{3}</base64></value>\r\n" +
									"                                                  </param>\r\n" +
									"                                              </params>\r\n" +
									"                                            </methodCall>";

		const string _payloadXMLformat = "<params>\r\n" +
										 "                                                     <businessday>{0}</businessday>\r\n" +
										 "                                                     <tableversion>{1}</tableversion>\r\n" +
										 "                                                     <newcmu>0</newcmu>\r\n" +
										 "                                                     <compressed>{2}</compressed>\r\n" +
										 "                                                   </params>";

        /// <summary>
        /// The payload carries the business day as yyyyMMdd, the table version and the compressed
        /// flag, with newcmu fixed at 0, and is base64-encoded from its ASCII bytes. IDs are
        /// written as uppercase hex with a 0x prefix: report 255 becomes "0xFF" and register 10
        /// "ID=0xA".
        /// </summary>
        private string CreateXML(XMLRequestType request, int reportID, int registerID, DateTime businessDay, int tableVersion, int compressed)
        {
            string payloadXML = String.Format(_payloadXMLformat, businessDay.ToString("yyyyMMdd"), tableVersion, compressed);
            return String.Format(_xmlFormat, request.ToString(), "0x" + reportID.ToString("X"), "0x" + registerID.ToString("X"), Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(payloadXML)));
        }

		internal enum ErrorResponseCode
		{
			XMLParseError = -1,
			UnknownMethodName = -2,
			ParameterError = -3,
			InvalidMethodName = -4,
			ProcessError = -5,
			InternalQueuingError = -6,
			WorkAlreadyQueued = -7
		}

		internal enum ResponseCode
		{
			PayloadOK = 0,
			PayloadEmpty = 1,
			RequestInProcess = 99,
			/// <summary>
			/// Shares the value -5 with ErrorResponseCode.ProcessError.
			/// </summary>
			ReportGenerationFailed = -5,
			RequestAlreadyInProcess = 7
		}

		internal enum XMLRequestType
		{
			Upload = 0,
			Query = 1,
			Request = 2
		}

		#endregion
	}

}
