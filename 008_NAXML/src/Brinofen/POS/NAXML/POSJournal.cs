/*
 * Deserializes a whole NAXML POS journal with XmlSerializer. It then walks every event of every
 * JournalReport in document order and turns each into a SalesList through the NAXMLFactory
 * overload for its runtime type. Each list goes to Submit, inherited from MovementReport. The
 * entity check comes first, so nothing is read for an invalid entity. Each event has its own try,
 * so one failure is logged and the remaining events are still submitted.
 */
using System;
using System.IO;
using System.Xml.Serialization;

using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// Reads one NAXML POS journal file and submits the sales rows of each of its events, as the
    /// movement reports submit theirs.
    /// </summary>
    public class POSJournal : MovementReport
    {
        public POSJournal(string xmlFileName)
            : base(xmlFileName)
        {
        }

        /// <summary>
        /// True when the file was read and every event was stored; a file that cannot be read, or
        /// an event that fails, gives false.
        /// </summary>
        public bool ProcessJournal()
        {
            if (EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Invalid Entity Id.");
                return false;
            }

            NAXMLPOSJournal journal;
            try
            {
                // The reader is disposed before any event is processed, so the file is not held
                // open during submission.
                using (StreamReader sReader = new StreamReader(XMLFileName))
                {
                    journal = (NAXMLPOSJournal)new XmlSerializer(typeof(NAXMLPOSJournal)).Deserialize(sReader);
                }
            }
            catch (Exception x)
            {
                MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Fail to open journal xml file [{0}]. Exception: {1}", XMLFileName, x.ToString());
                return false;
            }

            bool returnVal = true;
            // ?? covers the null arrays left when a journal has no JournalReport or a report has
            // no events; such a file returns true.
            foreach (JournalReport report in journal.JournalReport ?? new JournalReport[0])
            {
                foreach (object journalEvent in report.Items ?? new object[0])
                {
                    try
                    {
                        Submit(GetSalesList(journalEvent));
                    }
                    catch (Exception x)
                    {
                        MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Exception occurred transferring journal event for EntityID:[{0}]. Exception: {1}", EntityId, x.ToString());
                        // The failure marks the file false but the loop continues, and events
                        // submitted earlier are not undone here.
                        returnVal = false;
                    }
                }
            }
            return returnVal;
        }

        private SalesList GetSalesList(object journalEvent)
        {
            if (journalEvent is SaleEvent)
                return NAXMLFactory.GetSalesList((SaleEvent)journalEvent, EntityId);
            if (journalEvent is RefundEvent)
                return NAXMLFactory.GetSalesList((RefundEvent)journalEvent, EntityId);
            if (journalEvent is VoidEvent)
                return NAXMLFactory.GetSalesList((VoidEvent)journalEvent, EntityId);
            if (journalEvent is FinancialEvent)
                return NAXMLFactory.GetSalesList((FinancialEvent)journalEvent, EntityId);
            if (journalEvent is OtherEvent)
                return NAXMLFactory.GetSalesList((OtherEvent)journalEvent, EntityId);
            // Items can hold only the six declared event types, so anything not matched above is a
            // MaintenanceAuditEvent.
            return NAXMLFactory.GetSalesList((MaintenanceAuditEvent)journalEvent, EntityId);
        }
    }
}
