/*
 * Turns one parsed Retalix discount record into a ticket discount line and files it into the
 * translated data under a matching key. The record constructor reads fields 4 to 12. The generic
 * setters raise change notifications and drop the cached Items map, so Items always reflects the
 * current field values. Items, the dictionary constructor and PropertyInformation all use the same
 * property names in the same order, so a dictionary built from Items can be read back into a new
 * line. ToSalesMain then projects the line into a single sales row scaled by the header quantity.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.Collections;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.Common.Data;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
namespace Brinofen.POS.Retalix.BusinessObjects
{
	[Serializable]
	public class TicketDiscountLine : RetalixLineBase
	{
		#region Private variables

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _serialNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _posBatchID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _cashierBatchID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tillNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _discountId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _discountAmount;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _discountName;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _supervisorID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _pOSID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static TicketDiscountLine _empty;
		/// <summary>
		/// Lazily built name-to-value snapshot of the fields, rebuilt by Items after any setter
		/// sets it back to null.
		/// </summary>
		private Dictionary<String, Object> _items;
		#endregion // Private variables

        #region Record Handler

        /// <summary>
        /// A Record Handler invokes the constructor that performs the Data Translation 
        /// and also stores the information in the TranslatedData dictionary for later 
        /// persistence.
        /// </summary>
        /// <param name="data">Reference to the RetalixData dictionary</param>
        /// <param name="record">Reference to the <see cref="Brinofen.POS.Retalix.BusinessObjects.RetalixRecordInfo"/></param>
        /// <returns>bool signaling if the HandlerFunction should keep storing the current incoming record</returns>
        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            // The parsed line itself is the lookup key, so the constructor must fully populate it
            // before the ContainsKey check.
            TicketDiscountLine line = new TicketDiscountLine(record);
            if (data.TranslatedData.ContainsKey(line) == true)
            {
                // A line is only stored when a matching key is already present; the list under
                // that key gets one more entry per handled record.
                data.TranslatedData[line].Add(line);
                return true;
            }
            else
            {
                // Nothing is stored for an unmatched record, and the false result is what tells
                // the caller about the miss.
                return false;
            }
        }

        #endregion

        #region Parsing Constructor

        public TicketDiscountLine(RetalixRecordInfo record)
            : base(record)
        {
            #region Field List
            // Positions 4 to 12 are read in the same order as TicketDiscountLineIndex; a missing
            // field falls back to 0, 0m or an empty name rather than the MinValue markers used by
            // Empty.
            record.GetFieldValue(4, out _serialNum, 0);
            record.GetFieldValue(5, out _posBatchID, 0);
            record.GetFieldValue(6, out _cashierBatchID, 0);
            record.GetFieldValue(7, out _tillNum, 0);
            record.GetFieldValue(8, out _discountId, 0);
            record.GetFieldValue(9, out _discountAmount, 0m);
            record.GetFieldValue(10, out _discountName, String.Empty);
            record.GetFieldValue(11, out _supervisorID, 0);
            record.GetFieldValue(12, out _pOSID, 0);
            #endregion // Field List

            // This must run after TillNum is read at position 7; moved earlier it would copy the
            // default 0 into _transactionID.
            this._transactionID = this.TillNum;
        }

        #endregion

        #region Public Properties

        #region SerialNum property
        virtual public int SerialNum
		{
			get
			{
				return _serialNum;
			}
			set
			{
				// Notification and cache reset happen only when the new value differs from the
				// stored one, so assigning the same number twice raises no PropertyChanged.
				if ((_serialNum != null || value != null) && (_serialNum == null || value == null || !_serialNum.Equals(value))) 
				{
 					_serialNum = value;
                    OnPropertyChanged("SerialNum");
					// Clearing the cache makes the next Items read rebuild the map with the new
					// value.
					_items = null;
				}
			}
		}
		#endregion

		#region PosBatchID property
		virtual public int PosBatchID
		{
			get
			{
				return _posBatchID;
			}
			set
			{
				if ((_posBatchID != null || value != null) && (_posBatchID == null || value == null || !_posBatchID.Equals(value))) 
				{
 					_posBatchID = value;
                    OnPropertyChanged("PosBatchID");
					_items = null;
				}
			}
		}
		#endregion

		#region CashierBatchID property
		virtual public int CashierBatchID
		{
			get
			{
				return _cashierBatchID;
			}
			set
			{
				if ((_cashierBatchID != null || value != null) && (_cashierBatchID == null || value == null || !_cashierBatchID.Equals(value))) 
				{
 					_cashierBatchID = value;
                    OnPropertyChanged("CashierBatchID");
					_items = null;
				}
			}
		}
		#endregion

		#region TillNum property
		virtual public int TillNum
		{
			get
			{
				return _tillNum;
			}
			set
			{
				if ((_tillNum != null || value != null) && (_tillNum == null || value == null || !_tillNum.Equals(value))) 
				{
 					_tillNum = value;
                    OnPropertyChanged("TillNum");
					_items = null;
				}
			}
		}
		#endregion

		#region DiscountId property
		virtual public int DiscountId
		{
			get
			{
				return _discountId;
			}
			set
			{
				if ((_discountId != null || value != null) && (_discountId == null || value == null || !_discountId.Equals(value))) 
				{
 					_discountId = value;
                    OnPropertyChanged("DiscountId");
					_items = null;
				}
			}
		}
		#endregion

		#region DiscountAmount property
		virtual public decimal DiscountAmount
		{
			get
			{
				return _discountAmount;
			}
			set
			{
				if ((_discountAmount != null || value != null) && (_discountAmount == null || value == null || !_discountAmount.Equals(value))) 
				{
 					_discountAmount = value;
                    OnPropertyChanged("DiscountAmount");
					_items = null;
				}
			}
		}
		#endregion

		#region DiscountName property
		virtual public string DiscountName
		{
			get
			{
				return _discountName;
			}
			set
			{
				// As a reference type, the name can move between null and text: null to null is no
				// change, while null to "x" or "x" to null counts as a change.
				if ((_discountName != null || value != null) && (_discountName == null || value == null || !_discountName.Equals(value))) 
				{
 					_discountName = value;
                    OnPropertyChanged("DiscountName");
					_items = null;
				}
			}
		}
		#endregion

		#region SupervisorID property
		virtual public int SupervisorID
		{
			get
			{
				return _supervisorID;
			}
			set
			{
				if ((_supervisorID != null || value != null) && (_supervisorID == null || value == null || !_supervisorID.Equals(value))) 
				{
 					_supervisorID = value;
                    OnPropertyChanged("SupervisorID");
					_items = null;
				}
			}
		}
		#endregion

		#region POSID property
		virtual public int POSID
		{
			get
			{
				return _pOSID;
			}
			set
			{
				if ((_pOSID != null || value != null) && (_pOSID == null || value == null || !_pOSID.Equals(value))) 
				{
 					_pOSID = value;
                    OnPropertyChanged("POSID");
					_items = null;
				}
			}
		}
		#endregion

		#endregion

		#region Constructors

		public TicketDiscountLine()
		{
		}

		/// <summary>
		/// The fields are assigned directly, so no PropertyChanged is raised and _items stays null
		/// until Items is first read.
		/// </summary>
		public TicketDiscountLine(int serialNum, int posBatchID, int cashierBatchID, int tillNum, int discountId, decimal discountAmount, string discountName, int supervisorID, int pOSID)
		:this()
		{
			_serialNum = serialNum;
			_posBatchID = posBatchID;
			_cashierBatchID = cashierBatchID;
			_tillNum = tillNum;
			_discountId = discountId;
			_discountAmount = discountAmount;
			_discountName = discountName;
			_supervisorID = supervisorID;
			_pOSID = pOSID;
		}

		public TicketDiscountLine(IDictionary dictionary)
			:this()
		{
 			// Keys here match the Items keys, so this constructor accepts an Items map; a missing
 			// key yields int.MinValue, decimal.MinValue or a null name, the same values Empty
 			// holds.
 			_serialNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SerialNum", int.MinValue);
			_posBatchID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosBatchID", int.MinValue);
			_cashierBatchID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "CashierBatchID", int.MinValue);
			_tillNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TillNum", int.MinValue);
			_discountId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "DiscountId", int.MinValue);
			_discountAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "DiscountAmount", decimal.MinValue);
			_discountName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "DiscountName", (string)null);
			_supervisorID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SupervisorID", int.MinValue);
			_pOSID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "POSID", int.MinValue);
		}

		#endregion

		#region Properties

		#region Items property
		[XmlIgnore]
		public override Dictionary<String, Object> Items
		{
			get
			{
				// The map is built on first read after construction or after any setter changed a
				// value, then reused until the next change.
				if(_items == null)
				{
					_items = new Dictionary<String, Object>();
					// Insertion order follows the property order in PropertyInformation.
					_items.Add("SerialNum", _serialNum);
					_items.Add("PosBatchID", _posBatchID);
					_items.Add("CashierBatchID", _cashierBatchID);
					_items.Add("TillNum", _tillNum);
					_items.Add("DiscountId", _discountId);
					_items.Add("DiscountAmount", _discountAmount);
					_items.Add("DiscountName", _discountName);
					_items.Add("SupervisorID", _supervisorID);
					_items.Add("POSID", _pOSID);				
				}
				return _items;
			}
		}
		#endregion

		#region Empty property
		public static TicketDiscountLine Empty
		{
			get
			{
				// The sentinel is created once per process and then shared by every caller, so any
				// change made to it is seen by all later readers of Empty.
				if (_empty == null)
				{
					_empty = new TicketDiscountLine();
					// Going through the setters from the default 0 values raises one
					// PropertyChanged per field, except DiscountName, which stays null and so
					// raises none.
					_empty.SerialNum = int.MinValue;
					_empty.PosBatchID = int.MinValue;
					_empty.CashierBatchID = int.MinValue;
					_empty.TillNum = int.MinValue;
					_empty.DiscountId = int.MinValue;
					_empty.DiscountAmount = decimal.MinValue;
					_empty.DiscountName = null;
					_empty.SupervisorID = int.MinValue;
					_empty.POSID = int.MinValue;
				}
				return _empty;
			}
		}
		#endregion

		#endregion

        #region ToSalesMain

        /// <summary>
        /// ToSalesMain conversion.
        /// </summary>
        public override SalesMainList ToSalesMain(IRetalixHeader header)
        {
            SalesMainList result = new SalesMainList();
            // One row per discount line: the quantity is the header's MasterQuantity widened to
            // double (MasterQuantity 3 gives 3.0), and the amount, discount id, name and
            // supervisor come from this line.
            result.Add(new SalesMain(null, "F", null, "Discount", null, null, null, 1d * header.MasterQuantity, DiscountAmount, null, null, null, 0, DiscountId, DiscountName, 0, SupervisorID, 0, 0M, String.Empty, null, String.Empty, null, null, null, null));
            return result;
        }
        #endregion

        #region PropertyCollection

        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection pic = new PropertyInfoCollection();
            Type type = typeof(TicketDiscountLine);
            // The reflection list has the same names and order as Items and the dictionary
            // constructor; renaming a property without updating these strings makes GetProperty
            // return null for it.
            pic.Add(type.GetProperty("SerialNum"));
            pic.Add(type.GetProperty("PosBatchID"));
            pic.Add(type.GetProperty("CashierBatchID"));
            pic.Add(type.GetProperty("TillNum"));
            pic.Add(type.GetProperty("DiscountId"));
            pic.Add(type.GetProperty("DiscountAmount"));
            pic.Add(type.GetProperty("DiscountName"));
            pic.Add(type.GetProperty("SupervisorID"));
            pic.Add(type.GetProperty("POSID"));
            return pic;
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            // The reader view exposes exactly the same properties as the general one.
            return PropertyInformation();
        }

        /// <summary>
        /// Record field positions, matching the indexes the parsing constructor passes to
        /// GetFieldValue.
        /// </summary>
        private enum TicketDiscountLineIndex
        {
            SerialNum = 4,
            PosBatchID = 5,
            CashierBatchID = 6,
            TillNum = 7,
            DiscountId = 8,
            DiscountAmount = 9,
            DiscountName = 10,
            SupervisorID = 11,
            POSID = 12
        }

        #endregion
    }
}
