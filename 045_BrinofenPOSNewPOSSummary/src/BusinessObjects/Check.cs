/*
 * Holds the identifying data of one transaction in fields that the constructor sets once and
 * read-only properties expose. PollDate alone transforms its value, reformatting the stored text
 * on every read.
 */
namespace Brinofen.POS.NewPOSSummary.BusinessObjects
{
	using System;
    using System.Globalization;

	public class Check
	{
		#region Member Definitions

		private int _entityId;           
		private DateTime _businessday;   
		private int _registerId;
        private long _transactionId;
        private long _posTransactionId;
        /// <summary>
        /// Kept as raw text; it is validated only when PollDate is read, not when the object is
        /// built.
        /// </summary>
        private string _pollDate;
        private string _clerkName;
        private int _clerkId;

		#endregion Member Definitions

		#region Properties

		public int EntityId
		{
			get { return _entityId; }
		}

		public DateTime BusinessDay
		{
			get { return _businessday; }
		}

		public int RegisterId
		{
			get { return _registerId; }
		}

	    public Int64 TransactionId
	    {
	        get { return _transactionId; }
	    }

        public Int64 POSTransactionId
	    {
	        get { return _posTransactionId; }
	    }

	    public string PollDate
	    {
	        get 
            {
                // The stored text must match the pattern exactly, or ParseExact throws a
                // FormatException. A null value throws an ArgumentNullException. The date part
                // gains dashes, so yyyyMMdd becomes yyyy-MM-dd, while the time part is unchanged.
                return DateTime.ParseExact(_pollDate, "yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss");
            }
	    }

        public int ClerkId
        {
            get 
            {
                return _clerkId;
            }
        }

        public string ClerkName
        {
            get { return _clerkName; }
        }

		#endregion Properties

		#region Constructors

		/// <summary>
		/// The constructor copies the values without any checks, so a malformed pollDate fails
		/// later, on first read.
		/// </summary>
		public Check(int entityId, DateTime businessDay, int registerId,Int64 TransactionId, Int64 posTransactionId, string pollDate, int clerkId, string clerkName)
		{
			_entityId = entityId;
			_businessday = businessDay;
			_registerId = registerId;
		    _transactionId = TransactionId;
            _posTransactionId =posTransactionId;
		    _pollDate = pollDate;
            _clerkId = clerkId;
		    _clerkName = clerkName;

		}

		#endregion Constructors		
	}
}
