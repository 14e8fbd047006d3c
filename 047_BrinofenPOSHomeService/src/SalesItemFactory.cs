/*
 * Turns the row a SqlDataReader is currently on into a SalesItemRecord, reading each tbSalesMain
 * column by name through SalesMainRepository's helpers; LoadLatestTransaction calls it once per
 * row. Record types are matched back to the enum by the same string form that inserts write, and
 * the business day is carried as text.
 */
using System;
using System.Data.SqlClient;
using System.Reflection;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common.Base.BusinessObjects;
using RENVATEC.Utilities;

namespace Brinofen.POS.HomeService
{
    public class SalesItemFactory : ISalesItemFactory
    {
        /// <summary>
        /// The reader must already be positioned on a row. Every named column must be in the result
        /// set or the indexer throws; only MicrosId is optional, so a query that doesn't select it
        /// leaves MicrosId null. PollCount goes through ReadNullableFloat because a SQL float comes
        /// back boxed as double, which the unboxing cast in ReadType cannot turn into decimal?.
        /// </summary>
        public SalesItemRecord CreateSalesRow(SqlDataReader reader)
        {
            var row = new SalesItemRecord
            {
                RecordType = GetRecordTypeFromDescription(SalesMainRepository.ReadType<string>(reader, "RecordType")),
                TransactionId = SalesMainRepository.ReadType<long?>(reader, "TransactionID"),
                RecordSubType = SalesMainRepository.ReadType<string>(reader, "RecordSubType"),
                EntityId = SalesMainRepository.ReadType<int?>(reader, "EntityID"),
                RegisterId = SalesMainRepository.ReadType<int?>(reader, "RegisterID"),
                PollDate = SalesMainRepository.ReadType<string>(reader, "PollDate"),
                PollCount = (decimal?)SalesMainRepository.ReadNullableFloat(reader, "PollCount"),
                PollAmount = SalesMainRepository.ReadType<decimal?>(reader, "PollAmount"),
                ClerkId = SalesMainRepository.ReadType<int?>(reader, "ClerkID"),
                ClerkName = SalesMainRepository.ReadType<string>(reader, "ClerkName"),
                CustomerId = SalesMainRepository.ReadType<string>(reader, "CustomerID"),
                Synced = SalesMainRepository.ReadType<int?>(reader, "Synced"),
                PLUCodeID = SalesMainRepository.ReadType<long?>(reader, "PLUCodeID"),
                PLUCode = SalesMainRepository.ReadType<string>(reader, "PLUCode"),
                SequenceNo = SalesMainRepository.ReadType<int?>(reader, "SequenceNo"),
                Flag = SalesMainRepository.ReadType<int?>(reader, "Flag"),
                ApplyTax = SalesMainRepository.ReadType<int?>(reader, "ApplyTax"),
                ItemTax = SalesMainRepository.ReadType<decimal?>(reader, "ItemTax"),
                PriceLevel = SalesMainRepository.ReadType<string>(reader, "PriceLevel"),
                SubTypeDescription = SalesMainRepository.ReadType<string>(reader, "SubTypeDescription"),
                POSTransactionId = SalesMainRepository.ReadType<long?>(reader, "POSTransactionID"),
                TransactionVerion = SalesMainRepository.ReadType<int?>(reader, "TransactionVersion"),
                ParentId = SalesMainRepository.ReadType<int?>(reader, "ParentId"),
                BusinessDay = NullableDateToString(reader),
                ItemDiscount = SalesMainRepository.ReadType<decimal?>(reader, "ItemDiscount"),
                MicrosId = SafeReadType<int?>(reader, null)
            };

            return row;
        }

        /// <summary>
        /// Always reads the MicrosId column, whatever T is. Any failure, such as a missing column
        /// or a type mismatch, becomes defaultValue.
        /// </summary>
        private static T SafeReadType<T>(SqlDataReader reader, T defaultValue)
        {
            try
            {
                return SalesMainRepository.ReadType<T>(reader, "MicrosId");
            }
            catch (Exception)
            {
                return defaultValue;
            }
        }

        /// <summary>
        /// Compares the stored string with the EnumUtils class name of each SalesRecordType value,
        /// in declaration order, and returns the first match. A null or unknown string throws,
        /// which aborts CreateSalesRow for that row.
        /// </summary>
        private static SalesRecordType GetRecordTypeFromDescription(string value)
        {
            foreach (var type in Enum.GetValues(typeof(SalesRecordType)))
            {
                if (EnumUtils<SalesRecordType>.GetClassName((SalesRecordType)type) == value)
                {
                    return (SalesRecordType)type;
                }
            }

            throw new AmbiguousMatchException($"[{value}] is not a valid SalesRecordType");
        }

        /// <summary>
        /// A NULL BusinessDay stays null, so GetSqlInsertCommand later leaves that column out; any
        /// other value becomes text with millisecond precision.
        /// </summary>
        private static string NullableDateToString(SqlDataReader reader)
        {
            var businessDay = SalesMainRepository.ReadType<DateTime?>(reader, "BusinessDay");
            return businessDay?.ToString("yyyy-MM-dd HH:mm:ss.fff");
        }
    }
}
