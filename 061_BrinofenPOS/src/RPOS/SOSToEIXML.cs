/*
 * Loads one Radiant speed-of-service export into a RadiantDocument in the constructor. When SOS
 * processing is enabled, ProcessSOS hands each SpeedOfService entry to that entry's own
 * ProcessSOS. RadiantRPOS uses the result to archive the file or move it to Error.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.POS.Common;
using Brinofen.POS.RPOS.SOSToEI;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.RPOS
{
    public class SOSToEIXML
    {
        private RadiantDocument SOSToEI { get; set; }
        private string FileName { get; set; }
        private int EntityId { get; set; }
        /// <summary>
        /// Constructor for SOSToEIXML class
        /// 
        /// do mapping from radiant export xml file to Invoventage SOSToEI.
        /// </summary>
        public SOSToEIXML(string fileName)
        {
            FileName = fileName;
            EntityId = StoreInfoService.GetEntityId();

            // Without a valid entity the file is never read, so ProcessSOS finds no document and
            // returns true.
            if (EntityId <= 0)
            {
                return;
            }
            
            try
            {
                using (StreamReader sr = new StreamReader(fileName))
                {
                    XmlSerializer deserialier = new XmlSerializer(typeof(RadiantDocument));
                    SOSToEI = (RadiantDocument)deserialier.Deserialize(sr);
                    sr.Close();
                }
            }
            catch (Exception ex)
            {
                // Read and deserialize errors are logged, not thrown, and likewise leave the
                // document null.
                POSHelper.OnError((Int64)EntityId, "SOSToEI Export XML File Error",
                    string.Format("Failed to Open SOSToEI Export XML File [{0}]. Exception: {1}", fileName, ex),
                    string.Empty);
            }
        }

        public bool ProcessSOS()
        {
            bool result = true;

            // When RPOSProcessSOS is off, the entries are skipped and true is returned, so the
            // file is still archived.
            if (SOSToEI != null && SOSToEI.SpeedOfService != null && RPOSConfiguration.RPOSProcessSOS)
            {
                foreach (RadiantDocumentSpeedOfService speedOfServiceDocument in SOSToEI.SpeedOfService)
                {
                    // Each entry has its own try block, so a failing entry is logged and turns the
                    // result false while later entries still run.
                    try
                    {
                        speedOfServiceDocument.ProcessSOS();
                    }
                    catch (Exception ex)
                    {
                        POSHelper.OnError((Int64)EntityId, "SOSToEI Process Error",
                            string.Format("SOSToEI Export XML File {0} Process Error. Exception: {1}", FileName, ex),
                            string.Empty);
                        result = false;
                    }
                }
            }

            return result;
        }

    }
}
