/*
 * Writes start-of-day and end-of-day marker records for a business date into the sales tables,
 * skipping the write when the marker already exists for this store and date. Each public method
 * first looks for an Operations record with its sub type. If none is found, it builds a list of
 * two records that share one transaction ID: a Transaction record and a copy of it retyped as
 * Operations. The transaction ID is packed from the day kind and the date, so it is the same on
 * every run for a given date. Submit writes the list inside one SQL transaction and adds a higher
 * version when the sequence number is already stored.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using Brinofen.Services.LiveLink;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using RENVATEC.Utilities;

namespace Brinofen.DORLEZA
{
    public class DorlezaDay
    {
        /// <summary>
        /// The sub type strings serve two purposes: they label the records written here, and the
        /// existence checks look them up later.
        /// </summary>
        const string DorlezaDayOpenRecordType = "DorlezaDayOpen";
        const string DorlezaDayCloseRecordType = "DorlezaDayClose";

        /// <summary>
        /// The byte values become the top bits of the transaction ID, so open and close IDs for the
        /// same date never collide.
        /// </summary>
        private enum DayType : byte
        {
            DayOpen = 1,
            DayClose = 2
        };

        public static void CreateDayOpen(DateTime businessDate)
        {
            // The Operations record is the marker this check looks for, so a second call for the
            // same date returns without writing anything.
            if (IsSODCreated(businessDate)) return;
            
            int storeId = StoreInfoService.GetEntityId();
            DateTime updateDate = DateTime.Now;
            // Sequence number and transaction ID are the same value. Submit uses both to spot a
            // record that was already stored.
            long tranID = GetTransactionIDForBusinessDate(DayType.DayOpen, businessDate);
            long sequenceNo = tranID;
            int regID = 0;
            int empID = 0;
            string tranData = "";
            string putDate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");

            int ictLoadCnt = 0;
            string recallId = null;
            int originalRegID = 0;
            int originalTransactionID = 0;
            int orgSequenceNumber = 0;
            string workstationID = "";
            int functionalArea = 0;
            double Qty = 0;
            decimal totalValue = 0;
            long menuVersion = 0;

            //Open for business
            Brinofen.BusinessObjects.LiveLink.SalesList tl = new Brinofen.BusinessObjects.LiveLink.SalesList();
            // Register, employee, quantities and original-transaction fields are all zero or
            // empty, because a day marker is not tied to any sale.
            Brinofen.BusinessObjects.LiveLink.Sales sr = new Brinofen.BusinessObjects.LiveLink.Sales(
                0,              //DBID
                EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>.GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Transaction), //Record Type
                tranID,         //TransationID
                DorlezaDayOpenRecordType,                     //Record Sub Type
                storeId,        //EntityID (Store ID)
                regID,          //RegisterID
                putDate,        //Transaction Date and Time
                Qty,            //Qty
                totalValue,     //Total $ Value
                empID,          //Employee Number
                tranData,       //Data
                "",             //Reference Number
                0,
                menuVersion,    //Menu Version
                DorlezaDayOpenRecordType,                     //SubTypeDescription
                functionalArea, //FunctionalArea
                originalRegID,  //Original RegisterID
                originalTransactionID,  //Orignal Transaction ID
                (decimal)orgSequenceNumber,   //OrigSequenceNumber
                workstationID,  //Workstation
                updateDate,     //Update Time
                "DORLEZA SOD",
                sequenceNo,
                ictLoadCnt,
                recallId,
                (long)0,
                businessDate,   //Business Date
                long.Parse("0"),   //BusinessTimestamp
                long.Parse("0")    //Version

                );

            tl.AddSalesRecord(sr);

            //Store Hours
            Brinofen.BusinessObjects.LiveLink.Sales bhr = new Brinofen.BusinessObjects.LiveLink.Sales(sr);
            // The copy keeps the transaction ID, date and other fields of sr and changes only its
            // type and sub type. This Operations record is what IsSODCreated later finds.
            bhr.RecordType = EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>.GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Operations);
            bhr.RecordSubType = DorlezaDayOpenRecordType;
            bhr.SubTypeDescription = DorlezaDayOpenRecordType;

            ((List<Brinofen.BusinessObjects.LiveLink.Sales>)tl).Add(bhr);

            // Submit throws MxException when the write fails, so the failure reaches the caller.
            Submit(tl);
        }
        public static void CreateDayClose(DateTime businessDate)
        {
            // Mirrors CreateDayOpen, using the close sub type, the DayClose ID bits and the
            // "DORLEZA EOD" label.
            if (IsEODCreated(businessDate)) return;

            int storeId = StoreInfoService.GetEntityId();
            DateTime updateDate = DateTime.Now;
            long tranID = GetTransactionIDForBusinessDate(DayType.DayClose, businessDate);
            long sequenceNo = tranID;
            int regID = 0;
            int empID = 0;
            string tranData = "";
            string putDate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");

            int ictLoadCnt = 0;
            string recallId = null;
            int originalRegID = 0;
            int originalTransactionID = 0;
            int orgSequenceNumber = 0;
            string workstationID = "";
            int functionalArea = 0;
            double Qty = 0;
            decimal totalValue = 0;
            long menuVersion = 0;

            Brinofen.BusinessObjects.LiveLink.SalesList tl = new Brinofen.BusinessObjects.LiveLink.SalesList();
            Brinofen.BusinessObjects.LiveLink.Sales sr = new Brinofen.BusinessObjects.LiveLink.Sales(
                0,              //DBID
                EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>.GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Transaction), //Record Type
                tranID,         //TransationID
                DorlezaDayCloseRecordType,                     //Record Sub Type
                storeId,        //EntityID (Store ID)
                regID,          //RegisterID
                putDate,        //Transaction Date and Time
                Qty,            //Qty
                totalValue,     //Total $ Value
                empID,          //Employee Number
                tranData,       //Data
                "",             //Reference Number
                0,
                menuVersion,    //Menu Version
                DorlezaDayCloseRecordType,                     //SubTypeDescription
                functionalArea, //FunctionalArea
                originalRegID,  //Original RegisterID
                originalTransactionID,  //Orignal Transaction ID
                (decimal)orgSequenceNumber,   //OrigSequenceNumber
                workstationID,  //Workstation
                updateDate,     //Update Time
                "DORLEZA EOD",
                sequenceNo,
                ictLoadCnt,
                recallId,
                (long)0,
                businessDate,   //Business Date
                long.Parse("0"),   //BusinessTimestamp
                long.Parse("0")    //Version

                );

            tl.AddSalesRecord(sr);

            //Store Hours
            Brinofen.BusinessObjects.LiveLink.Sales bhr = new Brinofen.BusinessObjects.LiveLink.Sales(sr);
            bhr.RecordType = EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>.GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Operations);
            bhr.RecordSubType = DorlezaDayCloseRecordType;
            bhr.SubTypeDescription = DorlezaDayCloseRecordType;

            ((List<Brinofen.BusinessObjects.LiveLink.Sales>)tl).Add(bhr);

            Submit(tl);
        }
        #region Database helpers

        /// <summary>
        /// A null list does nothing. Otherwise every outcome ends in either a commit or a rollback
        /// followed by an MxException.
        /// </summary>
        private static void Submit(Brinofen.BusinessObjects.LiveLink.SalesList transactionRecords)
        {
            bool success = true;
            SqlTransaction trans = null;

            if (transactionRecords != null)
            {
                try
                {
                    trans = DataHelper.BeginTransaction();

                    // Throwing here goes through the catch below, so it is logged and then turns
                    // into a rollback and rethrow.
                    if (trans == null)
                        throw new MxException("Failed to begin SQL transaction. Critical error!");

                    // If nothing is stored under this sequence number, the list goes in as is.
                    // Otherwise the same records are inserted again under the next version.
                    if (SalesMainService.GetRecordBySequenceNo(transactionRecords.EntityID, transactionRecords.BusinessDate,
                        transactionRecords.RegisterID, transactionRecords.TransactionID,
                        transactionRecords.SequenceNo, trans) == null)
                        SalesMainService.InsertSalesMain(transactionRecords, trans);
                    else
                    {
                        //Setting a new version number
                        int version = 0;

                        version = SalesMainService.GetLastTransactionVersion(transactionRecords.EntityID,
                            transactionRecords.BusinessDate, transactionRecords.RegisterID,
                            transactionRecords.TransactionID, trans);

                        // Example: if the last stored version is 2, the new rows are inserted as
                        // version 3, and earlier versions stay in the table.
                        version++;

                        transactionRecords.SetVersionNumber(version);

                        SalesMainService.InsertSalesMain(transactionRecords, trans);
                    }
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.SqlException, "Exception occurred inserting transaction records. Exception: {0}", ex.ToString());
                    success = false;
                }
                finally
                {
                    // Commit and rollback happen in finally so that both paths close the
                    // transaction opened above.
                    if (success)
                        DataHelper.CommitTransaction(trans);
                    else
                    {
                        DataHelper.RollbackTransaction(trans);

                        // The original exception has already been logged. Callers only see this
                        // generic message.
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }
            }

        }
        private static bool IsSODCreated(DateTime businessDate)
        {
            int storeId = StoreInfoService.GetEntityId();
            var recordType = EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>.GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Operations);
            var recordSubType = DorlezaDayOpenRecordType;

            // Matches on store, business date, record type and sub type only, not on transaction
            // ID or version.
            if (SalesMainService.CheckExists(storeId, businessDate, recordType, recordSubType))
                return true;
            else return false;
        }
        private static bool IsEODCreated(DateTime businessDate)
        {
            int storeId = StoreInfoService.GetEntityId();
            var recordType = EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>.GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Operations);
            var recordSubType = DorlezaDayCloseRecordType;

            if (SalesMainService.CheckExists(storeId, businessDate, recordType, recordSubType))
                return true;
            else return false;
        }
        #endregion

        #region Get Transaction ID

        /// <summary>
        /// Packs the day kind into bits 60 and up, and the date into the low 32 bits, giving one
        /// fixed ID per kind and date.
        /// </summary>
        private static long GetTransactionIDForBusinessDate(DorlezaDay.DayType lstt, DateTime businessDate)
        {
            ulong highBits = (byte)lstt;  //4 bits
            // Day uses bits 0–4 (values up to 31), month uses bits 5–9, and year starts at bit 10.
            // For example, month 3 and day 15 give low bits 3<<5|15 = 111, and year Y adds Y*1024.
            int daysPart = businessDate.Year << 10 |
                           businessDate.Month << 5 |
                           businessDate.Day;
            // Shifting 1 or 2 left by 60 stays below the sign bit of long. So DayOpen IDs are 2^60
            // plus the date bits, and DayClose IDs are 2^61 plus the date bits.
            return (long)highBits << 60 | (uint)daysPart;
        }
        #endregion
    }
}
