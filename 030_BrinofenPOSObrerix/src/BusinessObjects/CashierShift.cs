using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Xml.Serialization;

using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using DM = Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    /// <summary>
    /// This object represents the properties and methods of a CashierShift.
    /// </summary>
    [Serializable()]
    public class CashierShift : DM.EntityBase
    {
		/// <summary>Intermediate variable that holds the computed TransactionId.</summary>
		private long _transId;
		/// <summary>Represents the BusinessDay of this CashierShift.</summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _businessDay;
		
		/// <summary>Represents the PollDate of this CashierShift.</summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _pollDate;
		
		/// <summary>Represents the CashierId of this CashierShift.</summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _cashierId;
		
		/// <summary>Represents the CashierName of this CashierShift.</summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _cashierName;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static CashierShift _empty;
        private Dictionary<string, object> _items;

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.CashierShift" /> class.
        /// </summary>
        public CashierShift() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.CashierShift" /> class.
        /// </summary>
        /// <param name="businessDay">An <see cref="System.DateTime">System.DateTime</see> that represents the BusinessDay of this CashierShift.</param>
        /// <param name="pollDate">An <see cref="System.DateTime">System.DateTime</see> that represents the PollDate of this CashierShift.</param>
        /// <param name="cashierId">An <see cref="System.Int32">System.Int32</see> that represents the CashierId of this CashierShift.</param>
        /// <param name="cashierName">An <see cref="System.String">System.String</see> that represents the CashierName of this CashierShift.</param>
        public CashierShift(DateTime businessDay, DateTime pollDate, int cashierId, string cashierName) : this()
        {
            _businessDay = businessDay; _pollDate = pollDate; _cashierId = cashierId; _cashierName = cashierName;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.CashierShift" /> class.
        /// </summary>
        /// <param name="reader">An <see cref="System.Data.IDataReader">System.Data.IDataReader</see> to initialize from.</param>
        /// <param name="closeAfterRead">If <see cref="System.Boolean"/> is <c>true</c>, the <see cref="System.Data.IDataReader">IDataReader</see> will be closed after initialization.</param>
        /// <exception cref="System.ArgumentNullException"> If <paramref name="reader" /> is null.</exception>
        public CashierShift(IDataReader reader, bool closeAfterRead) : this()
        {
            // Missing columns fall back to sentinels: DATETIME_NULL for the dates, int.MinValue
            // for the id and null for the name; Empty uses the same sentinels.
            _businessDay = DataHelper.TryGetValueFromReader(reader, "BusinessDay", MxConstants.DATETIME_NULL);
            _pollDate = DataHelper.TryGetValueFromReader(reader, "PollDate", MxConstants.DATETIME_NULL);
            _cashierId = DataHelper.TryGetValueFromReader(reader, "CashierId", int.MinValue);
            _cashierName = DataHelper.TryGetValueFromReader<string>(reader, "CashierName", null);
            
            // The reader is read at its current row only; the caller must already have advanced
            // it.
            if (closeAfterRead)
                reader.Close();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.CashierShift" /> class.
        /// </summary>
        /// <param name="reader">An <see cref="System.Data.IDataReader">System.Data.IDataReader</see> to initialize from.</param>
        /// <exception cref="System.ArgumentNullException"> If <paramref name="reader" /> is null.</exception>
        public CashierShift(IDataReader reader) : this(reader, true) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.CashierShift" /> class.
        /// </summary>
        /// <param name="dictionary">An <see cref="System.Collections.IDictionary">IDictionary</see> to initialize from.</param>
        /// <exception cref="System.ArgumentNullException"> If <paramref name="dictionary" /> is null.</exception>
        public CashierShift(IDictionary dictionary) : this()
        {
            _businessDay = DataHelper.TryGetValueFromDictionary(dictionary, "BusinessDay", MxConstants.DATETIME_NULL);
            _pollDate = DataHelper.TryGetValueFromDictionary(dictionary, "PollDate", MxConstants.DATETIME_NULL);
            _cashierId = DataHelper.TryGetValueFromDictionary(dictionary, "CashierId", int.MinValue);
            _cashierName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CashierName", null);
            
        }

        #endregion

        #region Properties

        /// <summary>Gets or sets the BusinessDay for the CashierShift.</summary>
        /// <value>The value of the BusinessDay represented as a <see cref="System.DateTime">System.DateTime</see>.</value>
        public virtual DateTime BusinessDay
        {
            get 
			{ 
				return _businessDay; 
			}
            set 
			{
				// DateTime is a value type, so the boxed null checks never hold and the test
				// reduces to a change of value; the setter raises the event only on a real change.
				if(((object)_businessDay == null && (object)value != null) || ((object)value != null && !_businessDay.Equals(value)) || ((object)value == null && (object)_businessDay != null)) {

					_businessDay = value;
					OnPropertyChanged("BusinessDay");
					// Clearing the cache makes Items rebuild with the new value on next read.
					_items = null;
				}
            }
        }

        /// <summary>Gets or sets the PollDate for the CashierShift.</summary>
        /// <value>The value of the PollDate represented as a <see cref="System.DateTime">System.DateTime</see>.</value>
        public virtual DateTime PollDate
        {
            get 
			{ 
				return _pollDate; 
			}
            set 
			{
				if(((object)_pollDate == null && (object)value != null) || ((object)value != null && !_pollDate.Equals(value)) || ((object)value == null && (object)_pollDate != null)) {

					_pollDate = value;
					OnPropertyChanged("PollDate");
					_items = null;
				}
            }
        }

        /// <summary>Gets or sets the CashierId for the CashierShift.</summary>
        /// <value>The value of the CashierId represented as a <see cref="System.Int32">System.Int32</see>.</value>
        public virtual int CashierId
        {
            get 
			{ 
				return _cashierId; 
			}
            set 
			{
				if(((object)_cashierId == null && (object)value != null) || ((object)value != null && !_cashierId.Equals(value)) || ((object)value == null && (object)_cashierId != null)) {

					_cashierId = value;
					OnPropertyChanged("CashierId");
					_items = null;
				}
            }
        }

        /// <summary>Gets or sets the CashierName for the CashierShift.</summary>
        /// <value>The value of the CashierName represented as a <see cref="System.String">System.String</see>.</value>
        public virtual string CashierName
        {
            get 
			{ 
				return _cashierName; 
			}
            set 
			{
				// Both null and non-null names are covered, so Equals is called only on a non-null
				// field.
				if((_cashierName == null && value != null) || (value != null && !_cashierName.Equals(value)) || (value == null && _cashierName != null)) {

					_cashierName = value;
					OnPropertyChanged("CashierName");
					_items = null;
				}
            }
        }
        

        /// <summary>Gets the transaction id of this CashierShift.</summary>
        /// <value>The resulting computed <see cref="System.Int64"/>.</value>
        public long TransactionId
        {
            get
            {
                // The id is the sales type code, then the cashier id, then the poll time to the
                // second, all as text; for type code 4, cashier 12 and poll 2020-01-31 14:05:09 it
                // is 41220200131140509.
                var toConvert = string.Format("{0}{1}{2}", (int)PosConst.TransactionIdGenerationCode.CashierClose, CashierId, _pollDate.ToString(@"yyyyMMddHHmmss"));
                // A long holds at most 19 digits, so a long cashier id or type code makes the text
                // overflow and the parse fail.
                if(long.TryParse(toConvert, out _transId))
                    return _transId;
                // Failure is logged and signalled by -1 rather than thrown, so callers must check
                // for -1.
                MxLogger.LogError(MxLogger.LogCategory.POS ,"Cashier Shift.TransactionId error : cannot convert business day to transaction id for string : {0}", toConvert);
                return -1;
            }
        }

        /// <summary>[OVERRIDE]Collection of business key properties and their values.</summary>
        /// <value>The Items property is a built-in <see crf="System.Collections.Generic.Dictionary{TKey,TValue}">Dictionary</see> indexed by <see crf="System.String">string</see> and containing <see crf="System.Object">object</see>s. The keys correspond to the names of the business key properties and the values reflect the values of those properties in the current instance.</value>
        [XmlIgnore()]
        public override Dictionary<string, object> Items
        {
            get
            {
                // The dictionary is built once and reused until a setter clears it.
                if(_items == null) {

                    _items = new Dictionary<string, object>();
                    _items.Add("BusinessDay", _businessDay);
                    _items.Add("PollDate", _pollDate);
                    _items.Add("CashierId", _cashierId);
                    _items.Add("CashierName", _cashierName);
                }
                return _items;
            }
        }

        /// <summary>
        /// Gets a an empty instance of the class.
        /// An object that represents the Empty property of this CashierShift.
        /// </summary>
        /// <value>[NOTE: THIS SHOULD NEVER RETURN NULL!].</value>
        public static CashierShift Empty
        {
            get {

                // Built lazily on first use and then shared by every caller, so changing its
                // properties changes Empty for all of them.
                if(_empty == null) {

                    _empty = new CashierShift();
                    _empty.BusinessDay = MxConstants.DATETIME_NULL;
                    _empty.PollDate = MxConstants.DATETIME_NULL;
                    _empty.CashierId = int.MinValue;
                    _empty.CashierName = null;
                    
                }
                return _empty;
            }
        }

        #endregion

        #region Conversion

        /// <summary>
        /// Converts this CashierShift into a header record and a check record for the sales data.
        /// </summary>
        /// <param name="entityId">The id of the store entity the records belong to.</param>
        /// <returns>The list of sales records.</returns>
        public List<Sales> ToSalesMain(int entityId)
        {
            var salesRecords = new List<Sales>();
            // Both records carry the poll time as text in this fixed format.
            var pollDateText = PollDate.ToString("yyyy-MM-dd HH:mm:ss");

            // The header record, type "H", carries the transaction id both as its id and as its
            // reference.
            salesRecords.Add(new Sales(long.MinValue, "H", TransactionId, "CashierClose", entityId, 0, pollDateText, 0d, decimal.Zero,
                CashierId, CashierName, string.Empty, 0, long.MinValue, string.Empty, 0, 0, 0, decimal.Zero, string.Empty,
                DateTime.Now, string.Empty, TransactionId, 0, string.Empty, long.MinValue, BusinessDay, (decimal?)null));

            // The check record, type "C", differs from the header in its sequence value of 1 and
            // in naming "CashierClose" in the description slot.
            salesRecords.Add(new Sales(long.MinValue, "C", TransactionId, "CashierClose", entityId, 0, pollDateText, 0d, decimal.Zero,
                CashierId, CashierName, string.Empty, 0, long.MinValue, string.Empty, 1, 0, 0, decimal.Zero, string.Empty,
                DateTime.Now, "CashierClose", TransactionId, 0, string.Empty, long.MinValue, BusinessDay, (decimal?)null));

            return salesRecords;
        }

        #endregion

        #region Reflection

        /// <summary>
        /// An object that represents the PropertyInformation of this CashierShift.
        /// </summary>
        /// <returns>[NOTE: THIS SHOULD NEVER RETURN NULL!].</returns>
        public static PropertyInfoCollection PropertyInformation()
        {
            var result = new PropertyInfoCollection();
            var thisType = typeof(CashierShift);
            // Names must match the public properties exactly; a renamed property makes GetProperty
            // return null here.
            result.Add(thisType.GetProperty("BusinessDay"));
            result.Add(thisType.GetProperty("PollDate"));
            result.Add(thisType.GetProperty("CashierId"));
            result.Add(thisType.GetProperty("CashierName"));
            
            return result;
        }

        /// <summary>
        /// An object that represents the PropertyInformation of this CashierShift.
        /// </summary>
        /// <returns>[NOTE: THIS SHOULD NEVER RETURN NULL!].</returns>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }


        #endregion
    }
}
