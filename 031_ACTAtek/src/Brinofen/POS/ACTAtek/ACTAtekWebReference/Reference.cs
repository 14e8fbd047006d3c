/*
 * SOAP client for the clock's web service, built on SoapHttpClientProtocol. Each public method
 * passes its arguments to Invoke under the operation name and casts the first element of the
 * reply. The calls form a session: login returns a session id, getLogs takes that id with a
 * criteria object and returns the matching logs, and logout ends the session. The criteria class,
 * the log class and the event enum are serialized in the urn:ACTAtek namespace.
 */
using System;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Brinofen.POS.ACTAtek.ACTAtekWebReference
{
    /// <summary>
    /// Client of the clock's SOAP service (http://{ip}/cgi-bin/rpcrouter): the three operations the data source calls.
    /// </summary>
    [WebServiceBinding(Name = "ACTAtekBinding", Namespace = ACTAtek.ServiceNamespace)]
    public class ACTAtek : SoapHttpClientProtocol
    {
        public const string ServiceNamespace = "urn:ACTAtek";

        [SoapDocumentMethod(ServiceNamespace + "#login", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        [return: XmlElement("sessionID")]
        public long login(string userID, string password)
        {
            // The cast expects a long in the sessionID element; a reply carrying another type
            // fails here with InvalidCastException.
            return (long)Invoke("login", new object[] { userID, password })[0];
        }

        [SoapDocumentMethod(ServiceNamespace + "#getLogs", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        [return: XmlElement("log")]
        public Log[] getLogs(long sessionID, getLogsCriteria criteria)
        {
            return (Log[])Invoke("getLogs", new object[] { sessionID, criteria })[0];
        }

        [SoapDocumentMethod(ServiceNamespace + "#logout", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        public void logout(long sessionID)
        {
            Invoke("logout", new object[] { sessionID });
        }
    }

    [XmlType(Namespace = ACTAtek.ServiceNamespace)]
    public class getLogsCriteria
    {
        public DateTime from { get; set; }
        /// <summary>
        /// Each Specified flag decides whether the value-type field beside it is sent at all. With
        /// fromSpecified left false, from is omitted from the request even when it is set.
        /// employeeID and employeeName, being strings, are omitted when null.
        /// </summary>
        [XmlIgnore] public bool fromSpecified { get; set; }
        public DateTime to { get; set; }
        [XmlIgnore] public bool toSpecified { get; set; }
        public int departmentID { get; set; }
        [XmlIgnore] public bool departmentIDSpecified { get; set; }
        public string employeeID { get; set; }
        public string employeeName { get; set; }
        public eventType trigger { get; set; }
        [XmlIgnore] public bool triggerSpecified { get; set; }
    }

    [XmlType(Namespace = ACTAtek.ServiceNamespace)]
    public class Log
    {
        public long logID { get; set; }
        public string userID { get; set; }
        public DateTime timestamp { get; set; }
        public eventType trigger { get; set; }
    }

    [XmlType(Namespace = ACTAtek.ServiceNamespace)]
    public enum eventType
    {
        IN,
        OUT,
    }
}
