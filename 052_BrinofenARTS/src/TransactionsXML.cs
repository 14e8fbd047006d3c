/*
 * Loads an ARTS POSLog XML file into a POSLogType holding the first batch ID and each Transaction
 * element deserialized on its own. ProcessExport creates a new result on every call and reads the
 * file named at construction.
 */
namespace Brinofen.ARTS {
    using System;
    using System.Collections.Generic;
    using System.Xml;
    using System.Xml.Serialization;
    using Brinofen.ARTS.Exceptions;

    public class TransactionsXML {
        private POSLogType TransExport;
        private string XmlFileName;

        public TransactionsXML (string xmlFileName, int entityId) {
            XmlFileName = xmlFileName;
        }

        /// <summary>
        /// Processes the export.
        /// </summary>
        public POSLogType ProcessExport()
        {
            try
            {
                TransExport = new POSLogType();
                XmlDocument xDoc = new XmlDocument();
                // With no resolver, loading does not fetch external resources such as referenced
                // DTDs or entities.
                xDoc.XmlResolver = null;
                xDoc.Load(XmlFileName);
                XmlNamespaceManager mgr = new XmlNamespaceManager(xDoc.NameTable);
				if (xDoc.DocumentElement == null) throw new ArtsXmlException("Invalid XML document - missing Transaction root element", XmlFileName);
				// XPath 1.0 names without a prefix match only elements in no namespace, so prefix
				// "d" is bound to the root's namespace for the queries below.
				mgr.AddNamespace("d", xDoc.DocumentElement.NamespaceURI);

				// Any other root name returns an empty POSLogType with Batch and Transaction left
				// null.
				if (xDoc.DocumentElement.Name == "POSLog")
                {

                    XmlNodeList batch = xDoc.SelectNodes("//d:Batch/d:BatchID", mgr);

                    // The first BatchID found is used, or an empty string when there is none.
                    this.TransExport.Batch = new POSLogBatch()
                    {
                        BatchID = (batch != null && batch.Count > 0) ? batch[0].InnerText : ""
                    };

                    XmlNodeList transactions = xDoc.SelectNodes("//d:Transaction", mgr);
					if (transactions == null)
						throw new ArtsXmlException("Invalid XML document - No Transaction elements", XmlFileName);
					
					// The serializer's default namespace must match the document's, or the
					// Transaction elements would not deserialize.
					XmlSerializer s = new XmlSerializer(typeof(POSLogTransaction), xDoc.DocumentElement.NamespaceURI);

					List<POSLogTransaction> transList = new List<POSLogTransaction>();
					foreach (XmlNode node in transactions)
					{
						using (XmlNodeReader reader = new XmlNodeReader(node)) {
							POSLogTransaction temp = (POSLogTransaction)s.Deserialize(reader);
                            transList.Add(temp);
						}
					}
                    // With no transactions, Transaction stays null rather than an empty array.
                    if (transList.Count > 0)
                    {
                        this.TransExport.Transaction = transList.ToArray();
                    }
                }
           }
            catch (Exception ex)
            {
                // Every failure is wrapped here, including the ArtsXmlException thrown above.
                throw new ArtsFileProcessException(String.Format("Failed to open transaction xml file [{0}].", XmlFileName), XmlFileName, ex);
            }
            return TransExport;
        }
    }
}
