/*
 * Turns one parsed NAXML fuel movement into a SalesList: one header Sales record followed by
 * detail Sales records. The movement can be tank readings, fuel-grade or fuel-product meter
 * totals, or a single grade price change. Each constructor copies the shared identity fields
 * (transaction IDs, register, clerk, business date, poll date) from its movement and keeps the
 * movement itself. GetSalesList then builds the header and dispatches on the stored movement's
 * runtime type to the matching GetDetailRecords overload. Every record of one instance carries the
 * same TransactionID and the defaults from InitMandatoryField, so MovementReport can submit them
 * as one transaction.
 */
using System;
using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// Builds the header and detail sales records for one fuel movement; EntityId is static, the
    /// other record fields belong to each instance.
    /// </summary>
    internal class FuelEvent
    {
        #region Properties associated with Submit

        /// <summary>
        /// Because this is static, every constructor overwrites it, and all FuelEvent instances
        /// read the value passed to the most recent constructor. The record builders read it when
        /// GetSalesList runs, not when the instance was created.
        /// </summary>
        public static int EntityId { get; set; }

        long TransactionID { get; set; }

        long POSTransactionID { get; set; }

        int RegisterID { get; set; }

        DateTime BusinessDate { get; set; }

        int ClerkID { get; set; }

        string ClerkName { get; set; }

        int Synced { get; set; }

        string PollDate { get; set; }

        string SyncToken { get; set; }

        int TransactionVersion { get; set; }

        string PriceLevel { get; set; }

        DateTime DateAdded { get; set; }

        int SequenceNo { get; set; }

        long ParentId { get; set; }

        int Flag { get; set; }

        int ApplyTax { get; set; }

        decimal ItemTax { get; set; }

        string CustomerID { get; set; }
        #endregion

        /// <summary>
        /// Holds the source movement as one of the four constructor types;
        /// GetFinancialEventDetailRecords tests its runtime type to pick the detail builder.
        /// </summary>
        private object movement { get; set; }

        public FuelEvent(TankProductMovement tankProductMovement, int entityID)
        {
            // Sets the fixed record defaults first.
            this.InitMandatoryField();

            // The report sequence number serves as both TransactionID and POSTransactionID.
            // long.Parse throws on an empty or non-numeric value, and that exception reaches the
            // per-item catch in the calling ProcessMovement, which logs it and marks the file
            // failed.
            TransactionID = long.Parse(tankProductMovement.MovementHeader.ReportSequenceNumber);
            POSTransactionID = long.Parse(tankProductMovement.MovementHeader.ReportSequenceNumber);
            RegisterID = 0;
            BusinessDate = tankProductMovement.MovementHeader.BusinessDate;
            ClerkID = 0;
            ClerkName = "";
            // Tank readings take their poll time from the reading date and time rather than the
            // movement end time. The "yyyy-MMM-dd" pattern puts the current culture's abbreviated
            // month name between year and day, followed by a 24-hour time.
            PollDate = tankProductMovement.TankProdMovementHeader.ReadingDate.ToString("yyyy-MMM-dd") + " " + tankProductMovement.TankProdMovementHeader.ReadingTime.ToString("HH:mm:ss");

            movement = tankProductMovement;
            EntityId = entityID;
        }

        public FuelEvent(FuelProductMovement fuelProductMovement, int entityID)
        {
            this.InitMandatoryField();

            TransactionID = long.Parse(fuelProductMovement.MovementHeader.ReportSequenceNumber);
            POSTransactionID = long.Parse(fuelProductMovement.MovementHeader.ReportSequenceNumber);
            RegisterID = 0;
            BusinessDate = fuelProductMovement.MovementHeader.BusinessDate;
            ClerkID = 0;
            ClerkName = "";
            // Product and grade movements poll at the movement's end date and time.
            PollDate = fuelProductMovement.MovementHeader.EndDate.ToString("yyyy-MMM-dd") + " " + fuelProductMovement.MovementHeader.EndTime.ToString("HH:mm:ss");

            movement = fuelProductMovement;
            EntityId = entityID;
        }

        public FuelEvent(FuelGradeMovement fuelGradeMovement, int entityID)
        {
            this.InitMandatoryField();

            TransactionID = long.Parse(fuelGradeMovement.MovementHeader.ReportSequenceNumber);
            POSTransactionID = long.Parse(fuelGradeMovement.MovementHeader.ReportSequenceNumber);
            // Only grade movements carry a register and cashier. ClerkName keeps the raw cashier
            // ID text, while ClerkID is its integer form from UtilityService.GetIntID.
            RegisterID = UtilityService.GetIntID(fuelGradeMovement.SalesMovementHeader.RegisterID);
            BusinessDate = fuelGradeMovement.MovementHeader.BusinessDate;
            ClerkID = UtilityService.GetIntID(fuelGradeMovement.SalesMovementHeader.CashierID);
            ClerkName = fuelGradeMovement.SalesMovementHeader.CashierID;
            PollDate = fuelGradeMovement.MovementHeader.EndDate.ToString("yyyy-MMM-dd") + " " + fuelGradeMovement.MovementHeader.EndTime.ToString("HH:mm:ss");

            movement = fuelGradeMovement;
            EntityId = entityID;
        }

        public FuelEvent(FuelPriceMovementExportFGPMDetail fuelPriceMovement, int entityID)
        {
            this.InitMandatoryField();

            // A price change has no report sequence number, so TransactionID is the current local
            // time to the millisecond (17 digits, within long's 19-digit range) and
            // POSTransactionID is only the 8-digit date. Price changes processed on the same day
            // therefore share a POSTransactionID.
            TransactionID = long.Parse(System.DateTime.Now.ToString("yyyyMMddHHmmssfff"));
            POSTransactionID = long.Parse(System.DateTime.Now.ToString("yyyyMMdd"));
            RegisterID = 0;
            BusinessDate = fuelPriceMovement.ScheduledDate;
            ClerkID = 0;
            ClerkName = "";
            PollDate = fuelPriceMovement.ScheduledDate.ToString("yyyy-MMM-dd") + " " + fuelPriceMovement.ScheduledTime.ToString("HH:mm:ss");

            movement = fuelPriceMovement;
            EntityId = entityID;
        }

        /// <summary>
        /// Sets the fields that are the same for every fuel record: unsynced, version 0, no parent,
        /// no tax, and SequenceNo 0. DateAdded is stamped with the construction time, so all
        /// records of one instance share it.
        /// </summary>
        public void InitMandatoryField()
        {
            Synced = 0;
            SyncToken = null;
            TransactionVersion = 0;
            PriceLevel = "";
            DateAdded = System.DateTime.Now;
            SequenceNo = 0;
            ParentId = 0;
            Flag = 0;
            ApplyTax = 0;
            ItemTax = 0;
            CustomerID = "";
        }

        public SalesList GetSalesList()
        {
            SalesList records = new SalesList();
            // The header is added before the details, so it is the first record in the list.
            records.AddSalesRecord(GetFinancialEventHeaderRecord());
            records.AddRange(GetFinancialEventDetailRecords());

            return records;
        }

        Sales GetFinancialEventHeaderRecord()
        {
            string RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header);
            string RecordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.FuelEvent);
            string RecordSource = "FuelEvent";
            long FeatureNumber = 0;
            string FeatureName = "";
            double Count = 0;
            decimal Amount = 0;
            // The header carries no count, amount or feature of its own; it only gives the
            // transaction its identity, subtype and poll date.
            return new Sales(0, RecordType, TransactionID, RecordSubType, EntityId, RegisterID, PollDate, Count, Amount, ClerkID, ClerkName, CustomerID, Synced, FeatureNumber, FeatureName, SequenceNo, Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, RecordSource, POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate);
        }

        SalesList GetFinancialEventDetailRecords()
        {
            // This stays null only if movement were none of the four types, which the constructors
            // rule out.
            SalesList salesList = null;
            if (movement is TankProductMovement)
            {
                salesList = GetDetailRecords((TankProductMovement)movement);
            }
            else if (movement is FuelGradeMovement)
            {
                salesList = GetDetailRecords((FuelGradeMovement)movement);
            }
            else if (movement is FuelProductMovement)
            {
                salesList = GetDetailRecords((FuelProductMovement)movement);
            }
            else if (movement is FuelPriceMovementExportFGPMDetail)
            {
                salesList = GetDetailRecords((FuelPriceMovementExportFGPMDetail)movement);
            }
            return salesList;
        }

        SalesList GetDetailRecords(TankProductMovement tpmMovement)
        {
            SalesList records = new SalesList();
            // Builds one record per tank detail; an empty TPMDetail array yields no detail
            // records.
            for (int idx = 0; idx < tpmMovement.TPMDetail.Length; idx++)
            {
                string RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FuelEvent);
                string RecordSubType = EnumUtils<FuelEventRecordSubType>.GetClassName(FuelEventRecordSubType.TankDip);
                string RecordSource = "TankDip";
                // TankID must parse as a number; FeatureName holds the tank's fuel product ID.
                long FeatureNumber = long.Parse(tpmMovement.TPMDetail[idx].TankID);
                string FeatureName = tpmMovement.TPMDetail[idx].FuelProductID;
                // This local PollDate hides the property but builds the same string the
                // constructor built.
                string PollDate = tpmMovement.TankProdMovementHeader.ReadingDate.ToString("yyyy-MMM-dd") + " " + tpmMovement.TankProdMovementHeader.ReadingTime.ToString("HH:mm:ss");
                // Count is the closing temperature-corrected volume and Amount is the ullage, so
                // for tank dips both columns hold volumes.
                double Count = System.Convert.ToDouble(tpmMovement.TPMDetail[idx].ClosingTemperatureCorrectedVolume.Value);
                decimal Amount = tpmMovement.TPMDetail[idx].Ullage.Value;
                Sales record = new Sales(0, RecordType, TransactionID, RecordSubType, EntityId, RegisterID, PollDate, Count, Amount, ClerkID, ClerkName, CustomerID, Synced, FeatureNumber, FeatureName, SequenceNo, Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, RecordSource, POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate);
                records.Add(record);
            }
            return records;
        }

        SalesList GetDetailRecords(FuelGradeMovement fgmMovement)
        {
            SalesList records = new SalesList();
            for (int fgmIdx = 0; fgmIdx < fgmMovement.FGMDetail.Length; fgmIdx++)
            {
                string RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FuelEvent);
                string RecordSubType = EnumUtils<FuelEventRecordSubType>.GetClassName(FuelEventRecordSubType.FuelGradeMovement);
                string RecordSource = "FGM MeterReading";
                // Only FGMPositionSummary items become records; other item kinds in a grade detail
                // are skipped.
                for (int item = 0; item < fgmMovement.FGMDetail[fgmIdx].Items.Length; item++)
                {
                    if (fgmMovement.FGMDetail[fgmIdx].Items[item] is FGMPositionSummary)
                    {
                        FGMPositionSummary fgmPositionSummary = (FGMPositionSummary)fgmMovement.FGMDetail[fgmIdx].Items[item];

                        long FeatureNumber = long.Parse(fgmPositionSummary.FuelPositionID);
                        // Every position row of one grade shares the name "FUEL-" plus the grade
                        // ID, while FeatureNumber identifies the fuel position.
                        string FeatureName = "FUEL-" + fgmMovement.FGMDetail[fgmIdx].FuelGradeID;
                        // Positions whose non-resettable volume total is zero or negative produce
                        // no record, so a grade with no positive totals adds nothing.
                        if (fgmPositionSummary.FGMNonResettableTotal.FuelGradeNonResettableTotalVolume.Value > 0)
                        {
                            // Count and Amount are the position's cumulative non-resettable volume
                            // and money totals.
                            double Count = System.Convert.ToDouble(fgmPositionSummary.FGMNonResettableTotal.FuelGradeNonResettableTotalVolume.Value);
                            decimal Amount = fgmPositionSummary.FGMNonResettableTotal.FuelGradeNonResettableTotalAmount.Value;

                            Sales record = new Sales(0, RecordType, TransactionID, RecordSubType, EntityId, RegisterID, PollDate, Count, Amount, ClerkID, ClerkName, CustomerID, Synced, FeatureNumber, FeatureName, SequenceNo, Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, RecordSource, POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate);
                            records.Add(record);
                        }
                    }
                }
            }
            return records;
        }

        SalesList GetDetailRecords(FuelProductMovement fpmMovement)
        {
            SalesList records = new SalesList();
            for (int fpmIdx = 0; fpmIdx < fpmMovement.FPMDetail.Length; fpmIdx++)
            {
                string RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FuelEvent);
                // Product rows share the FuelGradeMovement subtype with grade rows; RecordSource
                // "FPM MeterReading" is what tells them apart.
                string RecordSubType = EnumUtils<FuelEventRecordSubType>.GetClassName(FuelEventRecordSubType.FuelGradeMovement);
                string RecordSource = "FPM MeterReading";

                // FeatureNumberProd is the integer form of the product ID. It is passed to Sales
                // in the position where the other builders pass Flag.
                int FeatureNumberProd = UtilityService.GetIntID(fpmMovement.FPMDetail[fpmIdx].FuelProductID);
                string FeatureNameProd = fpmMovement.FPMDetail[fpmIdx].FuelProductID;

                for (int fpIdx = 0; fpIdx < fpmMovement.FPMDetail[fpmIdx].FPMNonResettableTotals.Length; fpIdx++)
                {
                    // As with grades, only positions with a positive non-resettable volume become
                    // records; FeatureNumber is the fuel position.
                    if (fpmMovement.FPMDetail[fpmIdx].FPMNonResettableTotals[fpIdx].FuelProductNonResettableVolumeNumber.Value > 0)
                    {
                        long FeatureNumber = long.Parse(fpmMovement.FPMDetail[fpmIdx].FPMNonResettableTotals[fpIdx].FuelPositionID);
                        double Count = System.Convert.ToDouble(fpmMovement.FPMDetail[fpmIdx].FPMNonResettableTotals[fpIdx].FuelProductNonResettableVolumeNumber.Value);
                        decimal Amount = fpmMovement.FPMDetail[fpmIdx].FPMNonResettableTotals[fpIdx].FuelProductNonResettableAmountNumber.Value;

                        Sales record = new Sales(0, RecordType, TransactionID, RecordSubType, EntityId, RegisterID, PollDate, Count, Amount, ClerkID, ClerkName, CustomerID, Synced, FeatureNumber, FeatureNameProd, SequenceNo, FeatureNumberProd, ApplyTax, ItemTax, PriceLevel, DateAdded, RecordSource, POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate);
                        records.Add(record);
                    }
                }
            }
            return records;
        }

        SalesList GetDetailRecords(FuelPriceMovementExportFGPMDetail fgpmMovement)
        {
            SalesList records = new SalesList();

            string RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FuelEvent);
            string RecordSubType = EnumUtils<FuelEventRecordSubType>.GetClassName(FuelEventRecordSubType.FuelGradePriceMovement);
            // Builds exactly one record per price change, with the change description appended to
            // RecordSource.
            string RecordSource = "FGPM PriceChange " + fgpmMovement.FGPMData.Description;
            long FeatureNumber = 0;
            string FeatureName = "FUEL-" + fgpmMovement.FGPMData.FuelGradeID;
            // Count holds the new regular sell price and Amount the old sell price, each 0 when
            // the text is empty. Both parse with the current culture, and non-numeric text throws
            // FormatException.
            double Count = fgpmMovement.FGPMData.RegularSellPrice == string.Empty ? 0 : System.Convert.ToDouble(fgpmMovement.FGPMData.RegularSellPrice);
            decimal Amount = fgpmMovement.FGPMData.OldSellPrice == string.Empty ? 0 : System.Convert.ToDecimal(fgpmMovement.FGPMData.OldSellPrice);
            Sales record = new Sales(0, RecordType, TransactionID, RecordSubType, EntityId, RegisterID, PollDate, Count, Amount, ClerkID, ClerkName, CustomerID, Synced, FeatureNumber, FeatureName, SequenceNo, Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, RecordSource, POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate);
            records.Add(record);

            return records;
        }
    }
}
