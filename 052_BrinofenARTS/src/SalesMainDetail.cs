/*
 * Holds one flat sales record as plain settable properties, with no checks or behaviour of its
 * own. An instance can be built empty and filled through the setters, copied from another
 * instance, or filled in one call by the positional constructor. Every property is a value type, a
 * nullable value type or a string, so a copy shares no mutable state with its source.
 */
using System;

namespace Brinofen.ARTS
{
    public class SalesMainDetail
    {
        public long SalesMainID { get; set; }
        public string RecordType { get; set; }
        public long TransactionID { get; set; }
        public string RecordSubType { get; set; }
        public int EntityID { get; set; }
        public int RegisterID { get; set; }
        public string PollDate { get; set; }
        public double PollCount { get; set; }
        public decimal PollAmount { get; set; }
        public int ClerkID { get; set; }
        public string ClerkName { get; set; }
        public string CustomerID { get; set; }
        public int Synced { get; set; }
        public long PLUCodeID { get; set; }
        public string PLUCode { get; set; }
        /// <summary>
        /// Unlike the other counters, this one is nullable: it stays null after the default
        /// constructor, while the positional constructor always gives it a value because its
        /// parameter is a plain int.
        /// </summary>
        public int? SequenceNo { get; set; }
        public int Flag { get; set; }
        public int ApplyTax { get; set; }
        /// <summary>
        /// ItemTax and ItemDiscount are nullable, so an absent amount (null) stays distinct from an
        /// amount of 0m.
        /// </summary>
        public decimal? ItemTax { get; set; }
        public decimal? ItemDiscount { get; set; }
        public string PriceLevel { get; set; }
        public DateTime DateAdded { get; set; }
        public string SubTypeDescription { get; set; }
        public long POSTransactionID { get; set; }
        public int TransactionVersion { get; set; }
        public long? ParentId { get; set; }
        public DateTime? BusinessDay { get; set; }

        /// <summary>
        /// Leaves strings and nullable members null, numeric members at zero and DateAdded at
        /// default(DateTime), which is DateTime.MinValue.
        /// </summary>
        public SalesMainDetail()
        {
        }

        /// <summary>
        /// Copies all 27 properties from clone one by one; a null clone throws
        /// NullReferenceException on the first read of clone.SalesMainID.
        /// </summary>
        public SalesMainDetail(SalesMainDetail clone) : this()
        {
            SalesMainID = clone.SalesMainID;
            SequenceNo = SequenceNo;
            RecordType = clone.RecordType;
            TransactionID = clone.TransactionID;
            RecordSubType = clone.RecordSubType;
            EntityID = clone.EntityID;
            RegisterID = clone.RegisterID;
            PollDate = clone.PollDate;
            PollCount = clone.PollCount;
            PollAmount = clone.PollAmount;
            ClerkID = clone.ClerkID;
            ClerkName = clone.ClerkName;
            CustomerID = clone.CustomerID;
            Synced = clone.Synced;
            PLUCodeID = clone.PLUCodeID;
            PLUCode = clone.PLUCode;
            // Takes SequenceNo from clone here, so a null sequence number in the source stays null
            // in the copy.
            SequenceNo = clone.SequenceNo;
            Flag = clone.Flag;
            ApplyTax = clone.ApplyTax;
            ItemTax = clone.ItemTax;
            ItemDiscount = clone.ItemDiscount;
            PriceLevel = clone.PriceLevel;
            DateAdded = clone.DateAdded;
            SubTypeDescription = clone.SubTypeDescription;
            POSTransactionID = clone.POSTransactionID;
            TransactionVersion = clone.TransactionVersion;
            ParentId = clone.ParentId;
            BusinessDay = clone.BusinessDay;
        }

        /// <summary>
        /// Takes one argument per property, in declaration order, and assigns each unchanged; no
        /// argument is checked, so null strings, zero IDs and negative amounts pass straight
        /// through.
        /// </summary>
        public SalesMainDetail(long salesMainID, string recordType, long transactionID, string recordSubType, int entityID, int registerID, string pollDate, double pollCount, decimal pollAmount, int clerkID, string clerkName, string customerID, int synced, long pluCodeID, string pluCode, int sequenceNo, int flag, int applyTax, decimal? itemTax, decimal? itemDiscount, string priceLevel, DateTime dateAdded, string subTypeDescription, long posTransactionID, int transactionVersion, long? parentId, DateTime? businessDay) : this()
        {
            SalesMainID = salesMainID;
            RecordType = recordType;
            TransactionID = transactionID;
            RecordSubType = recordSubType;
            EntityID = entityID;
            RegisterID = registerID;
            PollDate = pollDate;
            PollCount = pollCount;
            PollAmount = pollAmount;
            ClerkID = clerkID;
            ClerkName = clerkName;
            CustomerID = customerID;
            Synced = synced;
            PLUCodeID = pluCodeID;
            PLUCode = pluCode;
            SequenceNo = sequenceNo;
            Flag = flag;
            ApplyTax = applyTax;
            ItemTax = itemTax;
            ItemDiscount = itemDiscount;
            PriceLevel = priceLevel;
            DateAdded = dateAdded;
            SubTypeDescription = subTypeDescription;
            POSTransactionID = posTransactionID;
            TransactionVersion = transactionVersion;
            ParentId = parentId;
            BusinessDay = businessDay;
        }
    }
}
