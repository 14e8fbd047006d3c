/*
 * Plugs a summary-report XML import into the shared XML gateway base. The constructor loads the
 * service type mappings from configuration, and the overridden properties supply the base with its
 * name, enable flag, poll interval, folder, file mask, batch size, delay between files and archive
 * compression, each read from NewPOSSummaryConfiguration on every access. For each file,
 * ProcessXmlSpecific loads the document and picks a report object from the root's requestDataType
 * attribute. It then stamps the entity id on the report and returns the count from
 * AddSummaryReport. Any failure while loading is logged and yields 0.
 */
using System;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using Brinofen.POS.Common;
using Brinofen.POS.Common.Exceptions;
using Brinofen.LiveLink.Interface;
using RENVATEC.Utilities;
using Brinofen.POS.NewPOSSummary.BusinessObjects;
using Brinofen.POS.NewPOSSummary.Services;
using Brinofen.POS.NewPOSSummary.Services.Interface;

namespace Brinofen.POS.NewPOSSummary {
    /// <summary>
    /// The sales summary gateway
    /// </summary>
    public class NewPOSSummary : XmlPosCommonBase {

        public NewPOSSummary() : base() {
            // The default mapping string pairs names with '=' and separates pairs with ';', e.g.
            // "Delivery=HOME SERVICE".
            PrepareServiceTypeMappings( NewPOSSummaryConfiguration.NewPOSSummaryServiceTypeMappings);
        }

        public override string PosName {
            get { return "NewPOSSummary"; }
        }

        public override bool GatewayEnabled {
            get { return NewPOSSummaryConfiguration.NewPOSSummaryGatewayEnabled; }
        }

        public override int PollInterval {
            get { return NewPOSSummaryConfiguration.NewPOSSummaryPollInterval; }
        }

        public override int XmlNoOfFilesPerProcess {
            get { return NewPOSSummaryConfiguration.NewPOSSummaryNumberOfFilePerProcess; }
        }

        public override string XmlFilePath {
            get { return NewPOSSummaryConfiguration.NewPOSSummaryXMLFilePath; }
        }

        public override string XmlFileMask {
            get { return NewPOSSummaryConfiguration.NewPOSSummaryXMLFileMask; }
        }

        public override int MillisecondsDelayProcessBetweenFiles {
            get { return NewPOSSummaryConfiguration.NewPOSSummaryTransactionProcessDelay; }
        }

        public override bool CompressArchive {
            get { return NewPOSSummaryConfiguration.NewPOSSummaryCompressArchive; }
        }

        /// <summary>
        /// Writes the summary rows of one report file; a file that cannot be loaded is logged and
        /// gives nothing.
        /// </summary>
        public override int ProcessXmlSpecific(int entityId, string xmlFileName) {
            INewReport report = LoadReport(xmlFileName);
            // A null report means the file could not be loaded or no report was created for its
            // data type; returning 0 skips the file without throwing.
            if (report == null) {
                return 0;
            }

            // The entity id is set before AddSummaryReport, which receives GetServiceType as a
            // delegate for resolving service types.
            report.EntityId = entityId;
            return report.AddSummaryReport(GetServiceType);
        }

        /// <summary>
        ///  Loads an XML report from file, returns null
        ///  when unable to load or read the file
        /// </summary>
        private INewReport LoadReport(string xmlFileName) {

            try {
                XmlDocument doc = new XmlDocument();
                // With a null resolver, external DTDs and entities are not fetched while the file
                // loads.
                doc.XmlResolver = null;
                doc.Load(xmlFileName);

                if (doc.DocumentElement == null) {
                    throw new XmlFileProcessException("Invalid XML document - missing root element",
                        xmlFileName);
                }

                // If the root is not Response or lacks the attribute, SelectSingleNode gives null
                // and reading Value throws; the handler below turns that into a logged null.
                string reportName = doc.SelectSingleNode("/Response/@requestDataType").Value;


                // This covers an attribute that exists but is empty.
                if (string.IsNullOrEmpty(reportName)) {
                    throw new XmlFileProcessException("Invalid XML document - missing RequestDataType",
                        xmlFileName);
                }

                // Create the report
                INewReport report = NewReports.CreateReport(reportName, xmlFileName);
                

                if (report == null) {
                    return null;
                }

                return report;
            }
            catch (Exception exp) {
                // Only the exception message is logged, so the file name and message are the whole
                // record of the failure.
                MxLogger.LogError(MxLogger.LogCategory.Import,
                    "Exception occurred processing register report file [{0}] , Exception: {1}.", xmlFileName,
                    exp.Message);
                return null;
            }
           
        }
    }
}
