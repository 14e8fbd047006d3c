/*
 * Holds only a business day and a poll time and turns them into a pair of sales rows. Its id is
 * the digit 1 followed by the poll time as yyyyMMddHHmmss, and both rows carry that id, the poll
 * time as text and the business day. It can be built from values, from a data reader row or from a
 * dictionary, with MxConstants.DATETIME_NULL as the fallback for a missing field. The property
 * setters raise change notification and drop the cached Items dictionary, so hashing sees the new
 * values. A shared Empty instance serves as the null object.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.BusinessObjects.LiveLink;
using System.Collections;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    [Serializable()]
    public class DayClose : EntityBase
    {
        #region private members
        /// <summary>
        /// Only TransactionId uses it, as the target of each parse.
        /// </summary>
        private long _transId;

        #endregion

        #region Obrerix

        /// <summary>
        /// Computed on each read as "1" followed by the 14-digit poll time, which gives a 15-digit
        /// number. The leading 1 keeps it apart from summary-record ids for the same poll time,
        /// which start with 2, 3, 5 or 6.
        /// </summary>
        public long TransactionId
        {
            get
            {
                string str = string.Format("{0}{1}", 1, _pollDate.ToString("yyyyMMddHHmmss"));
                
                if (Int64.TryParse((str), out _transId))
                    return _transId;
                

                MxLogger.LogError(MxLogger.LogCategory.SPP, "DayClose.TransactionId error : cannot convert business day to transaction id for string : {0}", str);
                return -1;
            }
        }

        /// <summary>
        /// Returns a header row "H" and a detail row "C" that share one id. They differ only in
        /// type code and in the 16th argument, which is 0 on the header and 1 on the detail. Unlike
        /// SummaryInfoRecordBase, the poll time is written unshifted, and count and amount stay
        /// zero. Each row also carries DateTime.Now, so rows from separate calls differ in that
        /// field.
        /// </summary>
        public  List<Sales> ToSalesMain(int entityId)
            {
                List<Sales> salesMain = new List<Sales>();

                //insert the header record for all sumamry information
                salesMain.Add(new Sales(
                          long.MinValue,
                          "H",
                          TransactionId, 
                          "DayClose", 
                          entityId, 
                          0, 
                          PollDate.ToString("yyyy-MM-dd HH:mm:ss"), 
                          0,
                          decimal.Zero,
                        int.MinValue, 
                           String.Empty, 
                           String.Empty, 
                        0, 
                          long.MinValue, 
                          string.Empty, 
                        0, 
                        0, 
                        0, 
                          decimal.Zero,
                        String.Empty,
                     DateTime.Now, 
                        "DayClose", 
                      TransactionId,
                        0,
                        string.Empty, 
                      long.MinValue, 
                    BusinessDay, null)     );

	

                salesMain.Add(new Sales(
                          long.MinValue,
                    "C", 
                          TransactionId, 
                          "DayClose",
                          entityId,
                          0, 
                          PollDate.ToString("yyyy-MM-dd HH:mm:ss"), 
                          0,
                          decimal.Zero,
                        int.MinValue,
                        String.Empty,
                        String.Empty,
                        0, 
                          long.MinValue,
                          string.Empty, 
                        1, 
                        0, 
                        0,
                    decimal.Zero,
                        string.Empty, 
                     DateTime.Now, 
                     "DayClose", 
                     TransactionId,
                        0, 
                     string.Empty, 
                        long.MinValue, 
                    BusinessDay, null));
            
                return salesMain;
            }

        #endregion


        #region BusinessDay Property
		public virtual  DateTime BusinessDay
		{
			get
			{
				return _businessDay;
			}
			set
			{
				// Assigns, notifies and clears _items only when the value differs, so setting an
				// equal value raises no PropertyChanged. Clearing _items makes the next Items read
				// rebuild with the new value.
				if (_businessDay == null && value != null || (value != null && !_businessDay.Equals(value)) || (value == null && _businessDay != null))
				{
					_businessDay = value;
					OnPropertyChanged("BusinessDay");
                    _items = null;
				}
			}
		}


		#endregion BusinessDay Property
		
		#region PollDate Property
		public virtual  DateTime PollDate
		{
			get
			{
				return _pollDate;
			}
			set
			{
				// Uses the same change test as BusinessDay. The poll time also drives
				// TransactionId, so a change here changes the id on its next read.
				if (_pollDate == null && value != null || (value != null && !_pollDate.Equals(value)) || (value == null && _pollDate != null))
				{
					_pollDate = value;
					OnPropertyChanged("PollDate");
                    _items = null;
				}
			}
		}

		#endregion PollDate Property

		
		#region Constructor

		/// <summary>
		/// Leaves both dates at default(DateTime). Empty then sets them to DATETIME_NULL through
		/// the setters.
		/// </summary>
		public DayClose()
        {

        }
        /// <summary>
        /// Writes the fields directly, so no change notification is raised during construction.
        /// </summary>
        public DayClose(DateTime businessDay, DateTime pollDate): this()
        {
            this._businessDay = businessDay;
            this._pollDate = pollDate;

            
        }
		/// <summary>
		/// Reads the BusinessDay and PollDate columns from the reader's current row, with
		/// DATETIME_NULL as the fallback value. The caller must already have advanced the reader to
		/// a row. With closeAfterRead true, the reader is closed here and no later rows can be read
		/// from it.
		/// </summary>
		public DayClose(IDataReader reader, bool closeAfterRead)
            : this()
        {
            this._businessDay = DataHelper.TryGetValueFromReader(reader, "BusinessDay", MxConstants.DATETIME_NULL);
            this._pollDate = DataHelper.TryGetValueFromReader(reader, "PollDate", MxConstants.DATETIME_NULL);

            
            if (closeAfterRead)
            {
                reader.Close();
            }
        }

		/// <summary>
		/// Closes the reader after one row; use the two-argument form to keep reading a result set.
		/// </summary>
		public DayClose(IDataReader reader) : this(reader,true)
        {

        }
		/// <summary>
		/// Looks up the same two keys in a dictionary, with DATETIME_NULL as the fallback.
		/// </summary>
		public DayClose(IDictionary dictionary) : this()
        {
            this._businessDay = DataHelper.TryGetValueFromDictionary(dictionary, "BusinessDay", MxConstants.DATETIME_NULL);
            this._pollDate = DataHelper.TryGetValueFromDictionary(dictionary, "PollDate", MxConstants.DATETIME_NULL);

            
        }

		#endregion
        #region Items

        /// <summary>
        /// Returns a Dictionary of key/value pairs representing the members/fields of this
        /// object. For use in Hashing. Members that are null are not returned.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public override Dictionary<string,object> Items
        {
	        // Built on the first read and reused until a setter clears it; both dates are always
	        // added.
	        get
	        { 
                if (_items == null)
		        {
			        _items = new Dictionary<string,object>();
                    _items.Add("BusinessDay", _businessDay);
                    _items.Add("PollDate", _pollDate);
			
		        }
		        return _items;
	        }
        }
        #endregion Items
		#region Empty
        /// <summary>
        /// Gets the Empty version of the current class. The returned object has all the
        /// properties equal to MxConstants.DATETIME_NULL. Use this object for creating
        /// Null Objects
        /// </summary>
        public static DayClose Empty
        {
	        get
	        {
                // Created once and returned to every caller, so changing its properties changes
                // them for all of them.
                if (_empty == null)
                {
                    _empty = new DayClose();
                    _empty.BusinessDay = MxConstants.DATETIME_NULL;   
                    _empty.PollDate = MxConstants.DATETIME_NULL;   
                
                }
		        return _empty;
	        }
        }

		#endregion
        #region PropertyInformation
        /// <summary>
		/// Constructs a list of PropertyInfo objects based on all the members of the 
		/// current class.
		/// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection oPropertyInfo = new PropertyInfoCollection();
            Type oType = typeof(DayClose);
            // GetProperty looks these up by name, so renaming either property makes it add null.
            oPropertyInfo.Add(oType.GetProperty("BusinessDay"));
            oPropertyInfo.Add(oType.GetProperty("PollDate"));
            
            return oPropertyInfo;
        }

        /// <summary>
        /// Constructs a list of PropertyInfo objects based on all the members of the 
        /// current class that can be mapped directly from a table/view. Usually this
        /// is used for creating Data Readers.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            PropertyInfoCollection oPropertyInfo = new PropertyInfoCollection();
            // Returns exactly what PropertyInformation builds, with no extra properties for
            // readers.
            oPropertyInfo = PropertyInformation();

            
            return oPropertyInfo;
        }

       
        #endregion PropertyInformation
		#region MemberVariables
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _businessDay;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _pollDate;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static DayClose _empty;
        /// <summary>
        /// Cache for Items; null means it is rebuilt on the next read.
        /// </summary>
        private Dictionary<String, Object> _items;

		#endregion MemberVariables

    }
}
