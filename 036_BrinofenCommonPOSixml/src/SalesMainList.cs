/*
 * Holds the sales records of one POS transaction as an ordered list, stamps them with a version
 * and local ids, links children to parents, and flattens them into a one-table DataSet.
 * AddSalesRecord appends a record and copies its entity, register, transaction and business day
 * into the list-level header properties. UpdateParentId copies the ids that SetSalesMainId
 * assigns, so parent links only reflect list positions once ids are set. ToDataSet reads each
 * record's own fields, not the header properties.
 */
using System;
using System.Collections.Generic;
using System.Data;
using RENVATEC.Utilities;

namespace Brinofen.Common.POSixml
{
    /// <summary>
    /// A list of SalesMain records plus header values. List order matters: ids are given by
    /// position, and the parent lookup takes the first record with a matching item number.
    /// </summary>
    public class SalesMainList : List<SalesMain>
    {
        #region Public Properties

        /// <summary>
        /// Header value overwritten by every AddSalesRecord call, so it holds the last added
        /// record's value. Records appended with plain Add leave it unchanged.
        /// </summary>
        public int EntityID { get; set; }
        public DateTime BusinessDay { get; set; }
        public int RegisterID { get; set; }
        public long TransactionID { get; set; }
        /// <summary>
        /// No method of this class sets SequenceNo, so it stays 0 unless a caller assigns it.
        /// ToDataSet writes each record's own SequenceNo instead.
        /// </summary>
        public int SequenceNo { get; set; }

        #endregion Public Properties

        #region Public Methods

        /// <summary>
        /// Gives every record the same TransactionVersion; an empty list is left as it is.
        /// </summary>
        public void SetVersionNumber(int versionNumber)
        {
            foreach (var salesMain in this)
            {
                salesMain.TransactionVersion = versionNumber;
            }
        }

        /*
        * This function generates an id for each sales record. This is
        * an internal number used by the parochanneling service to refer
        * to a sales record locally. This is not to be mistaken with POS
        * transaction id, which unlike this is globally unique. The two most 
        * improtant points are that an id for sales record starts at 1 and 
        * is sequencial (without any gaps).
        */

        public void SetSalesMainId()
        {
            // Numbering restarts at 1 on each call, so calling again after adding or reordering
            // renumbers everything. For example, three records get 1, 2 and 3 in list order.
            long id = 1;
            foreach (var salesMain in this)
            {
                salesMain.SalesMainID = id++;
            }
        }

        /*
         * This method sets the parent id for children record. It must first
         * the item number for the records's parent and then find the id
         * for that parent and assign it to it.
         */

        public void UpdateParentId()
        {
            // For each child the whole list is searched from the start, so the cost grows with the
            // square of the record count.
            foreach (var salesMain in this)
            {
                // A ParentItemNumber of 0 marks a top-level record, whose ParentId is left
                // untouched.
                if (salesMain.ParentItemNumber != 0)
                {
                    foreach (var subSalesMain in this)
                    {
                        // Only the first record in list order with this ItemNumber is looked at.
                        // The final break ends the search whether or not a link was made.
                        if (salesMain.ParentItemNumber == subSalesMain.ItemNumber)
                        {
                            // An Item parent accepts Item and Financial (discount and tax) children.
                            // Any other child type under it leaves ParentId as it was.
                            if (subSalesMain.RecordType == EnumUtils<SalesRecordType>.GetClassName(
                                SalesRecordType.Item))
                            {
                                if (salesMain.RecordType == EnumUtils<SalesRecordType>.GetClassName(
                                    SalesRecordType.Item)
                                    || salesMain.RecordType == EnumUtils<SalesRecordType>.GetClassName(
                                        SalesRecordType.Financial)
                                    || salesMain.RecordType == EnumUtils<SalesRecordType>.GetClassName(
                                        SalesRecordType.Financial))
                                {
                                    // Takes the parent's local id, so SetSalesMainId must already
                                    // have run. For example, a child with ParentItemNumber 5,
                                    // whose parent has ItemNumber 5 and SalesMainID 2, gets
                                    // ParentId 2.
                                    salesMain.ParentId = subSalesMain.SalesMainID;
                                    break;
                                }
                            }
                            else if (
                                subSalesMain.RecordType == EnumUtils<SalesRecordType>.GetClassName(
                                    SalesRecordType.Financial)
                                && (salesMain.RecordType == EnumUtils<SalesRecordType>.GetClassName(
                                    SalesRecordType.Financial)
                                    || salesMain.RecordType == EnumUtils<SalesRecordType>.GetClassName(
                                        SalesRecordType.Financial)))
                            {
                                // A Financial parent only takes Financial children; an Item child
                                // under it keeps its old ParentId.
                                salesMain.ParentId = subSalesMain.SalesMainID;
                                break;
                            }

                            // Reached when the type rules rejected the link. It still stops the
                            // scan, so a later record with the same ItemNumber is never tried.
                            break;
                        }
                    }
                }
            }
        }

        /*
         * This sets the entity id, register, transaction and business day property
         * values with that of the the given salesrecord. This properties are defined
         * at header level.
         */

        public void AddSalesRecord(SalesMain salesRecord)
        {
            // A null record is ignored without error and leaves both the list and the header
            // unchanged.
            if (salesRecord != null)
            {
                EntityID = salesRecord.EntityID;
                RegisterID = salesRecord.RegisterID;
                TransactionID = salesRecord.TransactionID;
                BusinessDay = salesRecord.BusinessDay;
                // Appended at the end after the header update, so SetSalesMainId will give it the
                // next id in sequence.
                Add(salesRecord);
            }
        }

        /*
         * Creates a dataset of the list of the sales main data.
         */

        public DataSet ToDataSet()
        {
            // Every column name written below must exist in CreateDataTable, or the row indexer
            // throws for the unknown name.
            var dt = CreateDataTable();
            foreach (var sm in this)
            {
                var row = dt.NewRow();
                // Values are converted to the column's declared type on assignment. For example,
                // the long id goes into the Int64 SalesMainID column.
                row["SalesMainID"] = sm.SalesMainID;
                row["RecordType"] = sm.RecordType;
                row["RecordSubType"] = sm.RecordSubType;
                row["SubTypeDescription"] = sm.SubTypeDescription;
                row["EntityId"] = sm.EntityID;
                row["PollDate"] = sm.PollDate;
                row["PollAmount"] = sm.PollAmount;
                row["PollCount"] = sm.PollCount;
                // The same TransactionID is also written to POSTransactionID below, so both
                // columns always hold equal values.
                row["TransactionId"] = sm.TransactionID;
                row["TransactionVersion"] = sm.TransactionVersion;
                row["ClerkId"] = sm.ClerkID;
                row["CustomerID"] = sm.CustomerID;
                row["ClerkName"] = sm.ClerkName;
                row["RegisterId"] = sm.RegisterID;
                row["Synced"] = sm.Synced;
                row["PLUCodeId"] = sm.PLUCodeID;
                row["PLUCode"] = sm.PLUCode;
                row["SequenceNo"] = sm.SequenceNo;
                row["Flag"] = sm.Flag;
                // Records that UpdateParentId did not link carry whatever ParentId they already
                // had into this column.
                row["ParentId"] = sm.ParentId;
                row["ApplyTax"] = sm.ApplyTax;
                row["ItemTax"] = sm.ItemTax;
                row["ItemDiscount"] = sm.ItemDiscount;
                row["PriceLevel"] = sm.PriceLevel;
                row["DateAdded"] = sm.DateAdded;
                row["POSTransactionID"] = sm.TransactionID;
                row["BusinessDay"] = sm.BusinessDay;
                // Rows.Add enforces AllowDBNull, so a DBNull in a non-nullable column such as
                // RecordType, PollDate or DateAdded makes the add throw.
                dt.Rows.Add(row);
            }

            // The DataSet holds just this table. An empty list yields a table with all its columns
            // but no rows.
            return new DataSet()
                   {
                       Tables =
                       {
                           dt
                       }
                   };
        }

        /*
         * Creates sets of columns for the sales main table.
         */

        private DataTable CreateDataTable()
        {
            // Defines the table schema: column names, types and nullability. Type.GetType with
            // these System type names resolves the same types as typeof(long), typeof(string) and
            // so on.
            return new DataTable()
                   {
                       Columns =
                       {
                           new DataColumn()
                           {
                               // Int64 matches the long ids assigned by SetSalesMainId. The column
                               // is non-nullable, so every record carries an id, even 0 if
                               // SetSalesMainId was never called.
                               DataType = Type.GetType("System.Int64"), ColumnName = "SalesMainID",
                               AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.String"), ColumnName = "RecordType", AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.String"), ColumnName = "RecordSubType", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.String"), ColumnName = "SubTypeDescription",
                               AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int32"), ColumnName = "EntityId", AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.String"), ColumnName = "PollDate", AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Double"), ColumnName = "PollAmount", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Double"), ColumnName = "PollCount", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int64"), ColumnName = "TransactionId",
                               AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int32"), ColumnName = "TransactionVersion",
                               AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int32"), ColumnName = "ClerkId", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.String"), ColumnName = "CustomerID", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.String"), ColumnName = "ClerkName", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int32"), ColumnName = "RegisterId", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int32"), ColumnName = "Synced", AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int64"), ColumnName = "PLUCodeId", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.String"), ColumnName = "PLUCode", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int32"), ColumnName = "SequenceNo", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int32"), ColumnName = "Flag", AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int64"), ColumnName = "ParentId", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int32"), ColumnName = "ApplyTax", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Decimal"), ColumnName = "ItemTax", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Decimal"), ColumnName = "ItemDiscount", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.String"), ColumnName = "PriceLevel", AllowDBNull = true
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.DateTime"), ColumnName = "DateAdded", AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.Int64"), ColumnName = "POSTransactionID",
                               AllowDBNull = false
                           },
                           new DataColumn()
                           {
                               DataType = Type.GetType("System.DateTime"), ColumnName = "BusinessDay",
                               AllowDBNull = true
                           }
                       }
                   };
        }

        #endregion Public Methods
    }
}
