/*
 * Reads a speed-of-service XML export into RadiantDocument with XmlSerializer, then feeds each
 * SpeedOfService entry through SOSRecords. ProcessExport returns false when the entity id is not
 * positive, the file cannot be read or deserialized, the document is null, or any entry fails. A
 * failed entry stops all entries after it, because the whole loop sits inside one try. The
 * constructor has to run first, since it supplies the entity id that SOSRecords stamps on every
 * record.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;
using Brinofen.POS.Radiant.SOS;
using Brinofen.Services.LiveLink;
using MxLogger = RENVATEC.Utilities.MxLogger;
using MxLogLevel = RENVATEC.Utilities.MxLogger.LogCategory;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Class for processing XML export from the speed of service manager
    /// </summary>
    internal class SOSXML
    {
        /// <summary>
        /// Sets the static SOSRecords.EntityId, so the last SOSXML constructed decides the entity
        /// for all SOS processing.
        /// </summary>
        public SOSXML(string xmlFileName)
        {
            XMLFileName = xmlFileName;
            SOSRecords.EntityId = StoreInfoService.GetEntityId();
        }

        private RadiantDocument SOSDocument { get; set; }
        private int EntityId { get; set; }
        private string XMLFileName { get; set; }

        /// <summary>
        /// process the xml export file specified to db
        /// </summary>
        public bool ProcessExport()
        {
            var isSucceed = true;

            // An entity id of 0 or below means no store is configured. The method returns before
            // the file is even opened.
            if (SOSRecords.EntityId <= 0)
            {
                MxLogger.LogError(MxLogLevel.EpErrorLevel, @"Invalid Entity Id.");
                return false;
            }

            #region Deserialize xml export file

            try
            {
                using (var streamReader = new StreamReader(XMLFileName))
                {
                    var serializer = new XmlSerializer(typeof (RadiantDocument));
                    SOSDocument = (RadiantDocument) serializer.Deserialize(streamReader);
                    streamReader.Close();
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogLevel.EpErrorLevel, @"Fail to open SOS export xml file [{0}]. Exception: {1}", XMLFileName, ex);
                isSucceed = false;
                return isSucceed;
            }

            #endregion

            // process transactions
            if (SOSDocument != null)
            {
                try
                {
                    ProcessSOSDocument(SOSDocument);
                }
                catch (Exception ex)
                {
                    POSHelper.OnError(SOSRecords.EntityId, @"SOS Process Error",
                                        string.Format("SOS Process Error. File : {0}. Exception: {1}", XMLFileName, ex),
                                        @"Fail to process SOS export xml file [{0}]. Exception: {1}", XMLFileName, ex);
                    isSucceed = false;
                }
            }
            else
            {
                POSHelper.OnError(SOSRecords.EntityId, @"SOS Process Error",
                                    string.Format("SOS Process Error. No data to process in SOS export xml file {0}.", XMLFileName),
                                    @"No data to process in SOS export xml file [{0}].", XMLFileName);
                isSucceed = false;
            }
            return isSucceed;
        }

        /// <summary>
        /// A document without SpeedOfService entries does nothing and counts as success. Each entry
        /// runs Reset, Fill, ProcessSOS in that order, because SOSRecords keeps its state in static
        /// properties.
        /// </summary>
        private void ProcessSOSDocument(RadiantDocument sosDocument)
        {
            if (sosDocument.SpeedOfService != null)
            {
                // detail
                for (int i = 0; i < sosDocument.SpeedOfService.Length; i++)
                {
                    // reset first
                    SOSRecords.Reset();

                    RadiantDocumentSpeedOfService sosInfo = sosDocument.SpeedOfService[i];
                    SOSRecords.Fill(sosInfo);
                    SOSRecords.ProcessSOS();
                }
            }
        }
    }
}
