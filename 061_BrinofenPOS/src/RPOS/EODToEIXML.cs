/*
 * Reads one Radiant SOD/EOD export into a RadiantDocument in the constructor and passes its
 * BUStatus rows to RPOSEodSod: SOD rows go through ProcessSOD and EOD rows through ProcessEOD.
 * Both methods only read the loaded document, so either can run on any instance. RadiantRPOS
 * builds a fresh instance for the same file in each of its two passes.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.POS.Common;
using Brinofen.POS.RPOS.EODToEI;
using Brinofen.Services.LiveLink;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.RPOS
{
    /// <summary>
    /// EODToEIXML class
    /// 
    /// do mapping from radiant export xml file to EODToEI.
    /// </summary>
    public class EODToEIXML
    {
        private RadiantDocument EODToEI { get; set; }
        private string FileName { get; set; }
        private int EntityId { get; set; }
        public EODToEIXML(string fileName)
        {
            FileName = fileName;
            EntityId = StoreInfoService.GetEntityId();

            // With no valid entity the file is never read, so both process methods find no
            // document and return true.
            if (EntityId <= 0)
            {
                return;
            }

            try
            {
                using (StreamReader sr = new StreamReader(fileName))
                {
                    XmlSerializer deserialier = new XmlSerializer(typeof(RadiantDocument));
                    EODToEI = (RadiantDocument)deserialier.Deserialize(sr);
                    sr.Close();
                }
            }
            catch (Exception ex)
            {
                // Open and deserialize errors are logged here rather than thrown, which again
                // leaves the document null.
                POSHelper.OnError((Int64)EntityId, "EODToEI Export XML File Error",
                    string.Format("Failed to Open EODToEI Export XML File [{0}]. Exception: {1}", fileName, ex),
                    string.Empty);
            }
        }

        public bool ProcessSOD()
        {
            bool result = true;
            
            if (EODToEI != null && EODToEI.BUStatus != null)
            {
                foreach (RadiantDocumentBUStatus buStatusItem in EODToEI.BUStatus)
                {
                    // Each row has its own try block, so a failing row is logged and turns the
                    // result false while later rows still run.
                    try
                    {
                        // The match ignores case; rows with any other code, or a null code, are
                        // passed over.
                        if (string.Compare(buStatusItem.StatusCode, "SOD", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            RPOSEodSod.CreateSOD(buStatusItem);
                        }
                    }
                    catch (Exception ex)
                    {
                        POSHelper.OnError((Int64)EntityId, "EODToEI Process Error",
                            string.Format("EODToEI Export XML File {0} Process Error. Exception: {1}", FileName, ex),
                            string.Empty);
                        result = false;
                    }
                }
            }

            return result;
        }

        public bool ProcessEOD()
        {
            bool result = true;

            if (EODToEI != null && EODToEI.BUStatus != null)
            {
                foreach (RadiantDocumentBUStatus buStatusItem in EODToEI.BUStatus)
                {
                    try
                    {
                        // RadiantRPOS uses this result to send the whole file to Archive or to
                        // Error.
                        if (string.Compare(buStatusItem.StatusCode, "EOD", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            RPOSEodSod.CreateEOD(buStatusItem);
                        }
                    }
                    catch (Exception ex)
                    {
                        POSHelper.OnError((Int64)EntityId, "EODToEI Process Error",
                            string.Format("EODToEI Export XML File {0} Process Error. Exception: {1}", FileName, ex),
                            string.Empty);
                        result = false;
                    }
                }
            }

            return result;
        }

    }
}
