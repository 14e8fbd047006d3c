/*
 * Loads a transaction export XML file into a TranToEI.LHTranBatch and feeds its sales transactions
 * into the store's sales data. ProcessExport first posts a start-of-day record for the batch
 * through RPOSEodSod.CreateSOD. It then processes each transaction in file order, with a
 * configured pause between them, and reports a failed transaction without stopping the loop.
 */
using System;
using System.Xml.Serialization;
using System.IO;

using BussFacade = Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;
using Brinofen.Common.Data;
using RENVATEC.Utilities;
using Brinofen.POS.Common;
using System.Threading;

using TranToEI = Brinofen.POS.RPOS.TranToEI;

namespace Brinofen.POS.RPOS
{
    public class TranToEIXML
    {
        TranToEI.LHTranBatch TransExport { get; set; }
        int EntityId { get; set; }
        string FileName { get; set; }

        /// <summary>
        /// The entity ID is read once here; ProcessExport refuses to run when it is zero or
        /// negative.
        /// </summary>
        public TranToEIXML(string fileName)
        {
            FileName = fileName;
            EntityId = StoreInfoService.GetEntityId();
        }

        /// <summary>
        /// Returns false for a bad entity ID or a file that cannot be opened or deserialized;
        /// otherwise it returns true unless at least one transaction threw. A file with no sales
        /// transactions returns true without posting anything.
        /// </summary>
        public bool ProcessExport()
        {
            var success = true;

            // Make sure entity Id is valid before processing
            if (EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.Exception, "Invalid Entity Id.");
                return false;
            }

            // deserialized file
            try
            {
                using (StreamReader rdr = new StreamReader(FileName))
                {
                    var tranToEIXmlSerializer = new XmlSerializer(typeof(TranToEI.LHTranBatch));
                    TransExport = (TranToEI.LHTranBatch)tranToEIXmlSerializer.Deserialize(rdr);
                    rdr.Close();
                }
            }
            catch (Exception e)
            {
                POSHelper.OnError(EntityId, "Transaction Export File Error", string.Format("Failed to open transaction export xml file [{0}]. Exception: {1}", FileName, e.ToString()), string.Empty);
                return false;
            }

            // SOD is posted before any transaction so that the day's opening record precedes its
            // sales; an exception from CreateSOD is not caught here and leaves ProcessExport.
            if (TransExport != null && TransExport.ActiveStore_SalesTransaction != null)
            {
                // Create SOD in case it's not yet created.
                RPOSEodSod.CreateSOD(TransExport.ActiveStore_SalesTransaction);

                // Loop through records and insert
                foreach (var tran in TransExport.ActiveStore_SalesTransaction)
                {
                    try
                    {
                        tran.ProcessTransaction();
                    }
                    catch (Exception e)
                    {
                        POSHelper.OnError(EntityId, "Transaction Process Error", string.Format("Transaction {0} Process Error. Exception: {1}", tran.TransactionID, e), string.Empty);
                        success = false;
                    }

                    // The delay applies after every transaction, failed or not.
                    Thread.Sleep(RPOSConfiguration.RPOSTransactionProcessDelay);
                }
            }

            return success;
        }
    }
}
