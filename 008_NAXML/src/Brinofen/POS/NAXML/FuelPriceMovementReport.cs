/*
 * Handles price-change files: it reads one FuelPriceMovementExport from XMLFileName, turns each
 * FGPMDetail into a FuelEvent, and submits that event's records through the inherited Submit.
 * NAXMLMovement creates it with the parameterless base constructor, which resolves EntityId, and
 * sets XMLFileName before calling ProcessMovement. A false result sends the file to the Error
 * folder instead of Archive.
 */
using System;
using System.IO;
using System.Xml.Serialization;

using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// Maintains the encapsulation of the FuelPriceMovementReport message.
    /// </summary>
    public class FuelPriceMovementReport : MovementReport
    {
        private FuelPriceMovementExport _fuelPriceMovementExport { get; set; }

        public override bool ProcessMovement()
        {
            bool returnVal = true;

            // Without a positive entity ID, nothing is read or written.
            if (EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Invalid Entity Id.");
                return false;
            }

            try
            {
                // A missing file, or XML that does not match FuelPriceMovementExport, ends
                // processing here with false.
                using (StreamReader sReader = new StreamReader(XMLFileName))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(FuelPriceMovementExport));
                    _fuelPriceMovementExport = (FuelPriceMovementExport)serializer.Deserialize(sReader);
                    sReader.Close();
                }
            }
            catch (Exception x)
            {
                MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Fail to open transaction export xml file [{0}]. Exception: {1}", XMLFileName, x.ToString());
                return false;
            }

            if (_fuelPriceMovementExport != null)
            {
                if (_fuelPriceMovementExport.FuelPriceMovement != null)
                {
                    // Each price change is submitted in its own transaction. A failure in one is
                    // logged and makes the result false, while the rest still run and earlier ones
                    // stay committed.
                    foreach (FuelPriceMovementExportFGPMDetail item in _fuelPriceMovementExport.FuelPriceMovement)
                    {
                        try
                        {
                            ProcessFgpm(item);
                        }
                        catch (Exception x)
                        {
                            MxLogger.LogError(MxLogger.LogCategory.EDM_FED, "Exception occurred transferring transaction records for EntityID:[{0}]. Exception: {1}", EntityId, x.ToString());
                            returnVal = false;
                        }
                    }
                }
            }

            return returnVal;
        }

        void ProcessFgpm(FuelPriceMovementExportFGPMDetail movementFgpm)
        {
            FuelEvent fuel = new FuelEvent(movementFgpm, EntityId);
            var records = fuel.GetSalesList();
            Submit(records);
        }
    }
}
