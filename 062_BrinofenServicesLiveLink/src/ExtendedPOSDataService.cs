/*
 * Thin static wrappers that pass LiveLink extended POS records to and from the
 * Brinofen.Data.LiveLink.ExtendedPOSData data layer, casting action-type enums to int on the way.
 * Inserts take a SqlTransaction from the caller, so committing or rolling back stays with the
 * caller. An order is stored as its XML serialization.
 */
namespace Brinofen.Services.LiveLink
{
    using System;
    using System.IO;
    using System.Xml.Serialization;
    using System.Data;
    using System.Data.SqlClient;

    using RENVATEC.Utilities;
    using Brinofen.BusinessObjects.LiveLink;
    
    public class ExtendedPOSDataService
    {
        public static void DeleteSyncedByBusinessDay(DateTime businessDay, int deleteCount)
        {
            Brinofen.Data.LiveLink.ExtendedPOSData.PurgeByBusinessDay(businessDay, deleteCount);
        }

        public static ExtendedPOSDataList SelectUnSyncedItems(ExtendedPOSData.ActionTypeEnum actionType)
        {
            ExtendedPOSDataList extendedPosDataList = null;

            // The reader is disposed when this block ends, so the list constructor has to read
            // every row it needs before it returns.
            using (IDataReader reader = Brinofen.Data.LiveLink.ExtendedPOSData.SelectUnSyncedItems_Reader((int)actionType))
            {
                extendedPosDataList = new ExtendedPOSDataList(reader, true);
            }

            return extendedPosDataList;
        }

        public static Boolean CheckUnsyncedExists()
        {
            // True only when the scalar count is above zero.
            return Brinofen.Data.LiveLink.ExtendedPOSData.CheckExistsUnsyncedData_Scalar() > 0;
        }

        public static void SetExtendedPOSDataSyncStatus(long ExtendedPosId,
            int sync)
        {
            Brinofen.Data.LiveLink.ExtendedPOSData.SetTransactionsSyncedStatus(ExtendedPosId,sync);
        }

        public static long InsertOrder(FutureOrder order, SqlTransaction transaction, ExtendedPOSData.ActionTypeEnum actionType)
        {
            // The out value is discarded; the caller gets the data-layer return value instead.
            long? extendedId = 0;

            // Only interesting in the Date part not time
            DateTime promisedDate = order.PromisedDateTime.Date;

            // The promised date at midnight fills the same slot as BusinessDay in
            // InsertExtendedPOSData, and the full promised time fills the TransactionDate slot.
            // For example, a promise of 14:30 stores that day at 00:00 plus 14:30, along with
            // local DateTime.Now and the order's XML.
            return Brinofen.Data.LiveLink.ExtendedPOSData.InsertExtendedPOSData(out extendedId, (int)actionType, order.EntityId, order.PosTransactionId, promisedDate, order.PromisedDateTime, DateTime.Now, CreateXMLString(order), 0, string.Empty, transaction);
        }

        public static long InsertExtendedPOSData(ExtendedPOSData extendedPOSData, SqlTransaction transaction)
        {
            long? extendedId = 0;

            return Brinofen.Data.LiveLink.ExtendedPOSData.InsertExtendedPOSData(out extendedId, extendedPOSData.ActionTypeId, extendedPOSData.EntityId, extendedPOSData.POSTransactionId, extendedPOSData.BusinessDay, extendedPOSData.TransactionDate, DateTime.Now, extendedPOSData.POSData, 0, string.Empty, transaction);
        }

        static string CreateXMLString(FutureOrder order)
        {
            StringWriter stringWriter = new StringWriter();
			// Serializing to a StringWriter makes the XML declaration report utf-16, because that
			// is the writer's encoding.
			XmlSerializer xmlSerializer = new XmlSerializer(typeof(FutureOrder));
			xmlSerializer.Serialize(stringWriter, order);

            return stringWriter.ToString();
        }

    }
}
