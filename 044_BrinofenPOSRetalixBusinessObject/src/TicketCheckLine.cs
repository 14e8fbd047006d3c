/*
 * Holds one tender line of a ticket, with codes and names, an amount, bank, branch, account and
 * serial numbers, a date and approval strings, and converts it between several forms. A
 * RetalixRecordInfo is read by position into the private fields, and RecordHandler then files the
 * new line into a RetalixData bucket. Property setters raise change notifications and drop the
 * cached Items dictionary, which is rebuilt lazily with the same keys the dictionary constructor
 * reads back. Empty and the dictionary constructor use MinValue or null sentinels, while the
 * record constructor falls back to zeros and empty strings.
 */
namespace Brinofen.POS.Retalix.BusinessObjects
{
	using System;
	using System.Collections.Generic;
	using System.Data;
	using System.Diagnostics;
	using System.Reflection;
	using System.Xml.Serialization;
	using Brinofen.Common.Data;
	using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
	using RENVATEC.Utilities;
    using System.Xml.Schema;

	/// <summary>
	/// An Object useful for serializations or storing retail object.
	/// </summary>
	
	[Serializable()]
	public class TicketCheckLine : RetalixLineBase 
	{
						/// <summary>
						/// Every backing field is hidden from debugger variable windows, so the
						/// public properties are what shows up in the debugger.
						/// </summary>
						[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _posID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tillNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _billNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _posBatchID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _serialNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tenderCode;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _tenderName;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tenderSubCode;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _tenderSubName;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _totalAmount;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _bank;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _branch;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _account;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _checkSerial;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _dateValue;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _approval;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _approvalEx;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _approvalType;

 		/// <summary>
 		/// Lazily created, shared instance handed out by Empty; it stays null until Empty is first
 		/// read.
 		/// </summary>
 		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static TicketCheckLine _empty;

		/// <summary>
		/// Cache for Items, built on first read and set back to null by every property setter that
		/// changes a value, so the next read rebuilds it from the current fields.
		/// </summary>
		private System.Collections.Generic.Dictionary<string, object> _items;


// Enumerated Constants
            private enum TicketCheckLineIndex
            {
				/// <summary>
				/// Positional indexes of each value within a Retalix record, passed to
				/// GetFieldValue in the record constructor; they start at 4, and reordering a
				/// member here changes which record column feeds which property.
				/// </summary>
				PosID = 4,
				TillNum = 5,
				BillNum = 6,
				PosBatchID = 7,
				SerialNum = 8,
				TenderCode = 9,
				TenderName = 10,
				TenderSubCode = 11,
				TenderSubName = 12,
				TotalAmount = 13,
				Bank = 14,
				Branch = 15,
				Account = 16,
				CheckSerial = 17,
				DateValue = 18,
				Approval = 19,
				ApprovalEx = 20,
				ApprovalType = 21,
            }
// End of Enumerated Constants


        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            // The line is built before the lookup because the line itself is the key looked up in
            // TranslatedData.
            TicketCheckLine line = new TicketCheckLine(record);
            // TranslatedData is indexed by this line object, so whether a bucket is found depends
            // on how its key type matches a line.
            if (data.TranslatedData.ContainsKey(line))
                {
                    // A matching bucket gets this line appended, and true tells the caller the
                    // record was consumed.
                    data.TranslatedData[line].Add(line);
                    return true;
                }
            // With no matching key the newly built line is dropped and false is returned.
            return false;
        }

		public TicketCheckLine(RetalixRecordInfo record)
			: base(record)
		{
			// Each read takes the value at the enum's index; the last argument is the fallback, so
			// numeric fields become 0, strings become empty and the amount becomes 0.0M rather
			// than the MinValue sentinels used by Empty.
			record.GetFieldValue((int)TicketCheckLineIndex.PosID, out _posID, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.TillNum, out _tillNum, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.BillNum, out _billNum, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.PosBatchID, out _posBatchID, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.SerialNum, out _serialNum, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.TenderCode, out _tenderCode, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.TenderName, out _tenderName, string.Empty);
			record.GetFieldValue((int)TicketCheckLineIndex.TenderSubCode, out _tenderSubCode, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.TenderSubName, out _tenderSubName, string.Empty);
			record.GetFieldValue((int)TicketCheckLineIndex.TotalAmount, out _totalAmount, 0.0M);
			record.GetFieldValue((int)TicketCheckLineIndex.Bank, out _bank, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.Branch, out _branch, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.Account, out _account, 0);
			record.GetFieldValue((int)TicketCheckLineIndex.CheckSerial, out _checkSerial, 0);
			// An absent date becomes DateTime.MinValue here, whereas Empty and the dictionary
			// constructor use MxConstants.DATETIME_NULL.
			record.GetFieldValue((int)TicketCheckLineIndex.DateValue, out _dateValue, DateTime.MinValue);
			record.GetFieldValue((int)TicketCheckLineIndex.Approval, out _approval, string.Empty);
			record.GetFieldValue((int)TicketCheckLineIndex.ApprovalEx, out _approvalEx, string.Empty);
			record.GetFieldValue((int)TicketCheckLineIndex.ApprovalType, out _approvalType, string.Empty);
			// The till number goes through the virtual TillNum getter, so a subclass override of
			// TillNum decides the transaction ID; this must run after _tillNum is read above or
			// the ID would be 0.
			_transactionID = TillNum;
		}

        /// <summary>
        /// Builds a new SalesMainList and returns it without adding entries; the header argument is
        /// not read.
        /// </summary>
        public override SalesMainList ToSalesMain(IRetalixHeader header)
        {
            var list = new SalesMainList();

            return list;
        }

		#region Properties

		/// <summary>
		/// Each property below follows the same pattern: a setter call with an equal value does
		/// nothing, and a different value is stored, reported through OnPropertyChanged under the
		/// property's own name, and clears the Items cache.
		/// </summary>
		public virtual int PosID 
		{
			get { return _posID; }
            set
            {
                if (_posID != value)
                {
                    _posID = value;
                    OnPropertyChanged("PosID");
                    _items = null;
                }
            }
		}
		public virtual int TillNum 
		{
			get { return _tillNum; }
            set
            {
                if (_tillNum != value)
                {
                    _tillNum = value;
                    OnPropertyChanged("TillNum");
                    _items = null;
                }
            }
		}
		public virtual int BillNum 
		{
			get { return _billNum; }
            set
            {
                if (_billNum != value)
                {
                    _billNum = value;
                    OnPropertyChanged("BillNum");
                    _items = null;
                }
            }
		}
		public virtual int PosBatchID 
		{
			get { return _posBatchID; }
            set
            {
                if (_posBatchID != value)
                {
                    _posBatchID = value;
                    OnPropertyChanged("PosBatchID");
                    _items = null;
                }
            }
		}
		public virtual int SerialNum 
		{
			get { return _serialNum; }
            set
            {
                if (_serialNum != value)
                {
                    _serialNum = value;
                    OnPropertyChanged("SerialNum");
                    _items = null;
                }
            }
		}
		public virtual int TenderCode 
		{
			get { return _tenderCode; }
            set
            {
                if (_tenderCode != value)
                {
                    _tenderCode = value;
                    OnPropertyChanged("TenderCode");
                    _items = null;
                }
            }
		}
		/// <summary>
		/// For strings != compares contents, so assigning an equal string held in a different
		/// instance raises no notification.
		/// </summary>
		public virtual string TenderName 
		{
			get { return _tenderName; }
            set
            {
                if (_tenderName != value)
                {
                    _tenderName = value;
                    OnPropertyChanged("TenderName");
                    _items = null;
                }
            }
		}
		public virtual int TenderSubCode 
		{
			get { return _tenderSubCode; }
            set
            {
                if (_tenderSubCode != value)
                {
                    _tenderSubCode = value;
                    OnPropertyChanged("TenderSubCode");
                    _items = null;
                }
            }
		}
		public virtual string TenderSubName 
		{
			get { return _tenderSubName; }
            set
            {
                if (_tenderSubName != value)
                {
                    _tenderSubName = value;
                    OnPropertyChanged("TenderSubName");
                    _items = null;
                }
            }
		}
		/// <summary>
		/// Decimal equality ignores scale, so changing 10.0M to 10.00M counts as no change and
		/// raises no event.
		/// </summary>
		public virtual decimal TotalAmount 
		{
			get { return _totalAmount; }
            set
            {
                if (_totalAmount != value)
                {
                    _totalAmount = value;
                    OnPropertyChanged("TotalAmount");
                    _items = null;
                }
            }
		}
		public virtual int Bank 
		{
			get { return _bank; }
            set
            {
                if (_bank != value)
                {
                    _bank = value;
                    OnPropertyChanged("Bank");
                    _items = null;
                }
            }
		}
		public virtual int Branch 
		{
			get { return _branch; }
            set
            {
                if (_branch != value)
                {
                    _branch = value;
                    OnPropertyChanged("Branch");
                    _items = null;
                }
            }
		}
		public virtual int Account 
		{
			get { return _account; }
            set
            {
                if (_account != value)
                {
                    _account = value;
                    OnPropertyChanged("Account");
                    _items = null;
                }
            }
		}
		public virtual int CheckSerial 
		{
			get { return _checkSerial; }
            set
            {
                if (_checkSerial != value)
                {
                    _checkSerial = value;
                    OnPropertyChanged("CheckSerial");
                    _items = null;
                }
            }
		}
		/// <summary>
		/// A new DateTime that differs only in Kind but has the same ticks compares equal and is
		/// ignored.
		/// </summary>
		public virtual DateTime DateValue 
		{
			get { return _dateValue; }
            set
            {
                if (_dateValue != value)
                {
                    _dateValue = value;
                    OnPropertyChanged("DateValue");
                    _items = null;
                }
            }
		}
		public virtual string Approval 
		{
			get { return _approval; }
            set
            {
                if (_approval != value)
                {
                    _approval = value;
                    OnPropertyChanged("Approval");
                    _items = null;
                }
            }
		}
		public virtual string ApprovalEx 
		{
			get { return _approvalEx; }
            set
            {
                if (_approvalEx != value)
                {
                    _approvalEx = value;
                    OnPropertyChanged("ApprovalEx");
                    _items = null;
                }
            }
		}
		/// <summary>
		/// As with every setter here, clearing _items after the notification means handlers that
		/// read Items during the event still see the old cached values.
		/// </summary>
		public virtual string ApprovalType 
		{
			get { return _approvalType; }
            set
            {
                if (_approvalType != value)
                {
                    _approvalType = value;
                    OnPropertyChanged("ApprovalType");
                    _items = null;
                }
            }
		}



		#endregion
		/// <summary>
		/// Default Constructor
		/// </summary>
		public TicketCheckLine()
		{
		}

		/// <summary>
		/// Overload Constructor
		/// </summary>
		public TicketCheckLine(int posID, int tillNum, int billNum, int posBatchID, int serialNum, int tenderCode, string tenderName, int tenderSubCode, string tenderSubName, decimal totalAmount, int bank, int branch, int account, int checkSerial, DateTime dateValue, string approval, string approvalEx, string approvalType): this()
		{
			// Fields are assigned directly, so no change notifications are raised and the Items
			// cache, still null from construction, is simply built on first read.
			this._posID = posID;
			this._tillNum = tillNum;
			this._billNum = billNum;
			this._posBatchID = posBatchID;
			this._serialNum = serialNum;
			this._tenderCode = tenderCode;
			this._tenderName = tenderName;
			this._tenderSubCode = tenderSubCode;
			this._tenderSubName = tenderSubName;
			this._totalAmount = totalAmount;
			this._bank = bank;
			this._branch = branch;
			this._account = account;
			this._checkSerial = checkSerial;
			this._dateValue = dateValue;
			this._approval = approval;
			this._approvalEx = approvalEx;
			this._approvalType = approvalType;
		}

		/// <summary>
		/// Constructor with a dictionary object
		/// </summary>
		public TicketCheckLine(System.Collections.IDictionary dictionary): this()
		{
			// Keys match the names used by Items, so a dictionary taken from Items reproduces the
			// line; each fallback equals the value Empty sets for that field, so a missing key
			// reads as the empty sentinel.
			_posID = (int)dictionary.TryGetValueFromDictionary<int>("PosID", int.MinValue);
			_tillNum = (int)dictionary.TryGetValueFromDictionary<int>("TillNum", int.MinValue);
			_billNum = (int)dictionary.TryGetValueFromDictionary<int>("BillNum", int.MinValue);
			_posBatchID = (int)dictionary.TryGetValueFromDictionary<int>("PosBatchID", int.MinValue);
			_serialNum = (int)dictionary.TryGetValueFromDictionary<int>("SerialNum", int.MinValue);
			_tenderCode = (int)dictionary.TryGetValueFromDictionary<int>("TenderCode", int.MinValue);
			_tenderName = (string)dictionary.TryGetValueFromDictionary<string>("TenderName", null);
			_tenderSubCode = (int)dictionary.TryGetValueFromDictionary<int>("TenderSubCode", int.MinValue);
			_tenderSubName = (string)dictionary.TryGetValueFromDictionary<string>("TenderSubName", null);
			// An absent amount becomes decimal.MinValue, which differs from the 0.0M fallback in
			// the record constructor.
			_totalAmount = (decimal)dictionary.TryGetValueFromDictionary<decimal>("TotalAmount", decimal.MinValue);
			_bank = (int)dictionary.TryGetValueFromDictionary<int>("Bank", int.MinValue);
			_branch = (int)dictionary.TryGetValueFromDictionary<int>("Branch", int.MinValue);
			_account = (int)dictionary.TryGetValueFromDictionary<int>("Account", int.MinValue);
			_checkSerial = (int)dictionary.TryGetValueFromDictionary<int>("CheckSerial", int.MinValue);
			// The date fallback is MxConstants.DATETIME_NULL, the same value Empty assigns, so
			// missing dates compare equal to Empty's date.
			_dateValue = (DateTime)dictionary.TryGetValueFromDictionary<DateTime>("DateValue", RENVATEC.Utilities.MxConstants.DATETIME_NULL);
			_approval = (string)dictionary.TryGetValueFromDictionary<string>("Approval", null);
			_approvalEx = (string)dictionary.TryGetValueFromDictionary<string>("ApprovalEx", null);
			_approvalType = (string)dictionary.TryGetValueFromDictionary<string>("ApprovalType", null);
		}

		#region ToDictionary
		
		/// <summary>
		/// XmlIgnore keeps this derived dictionary out of XML serialization, so only the individual
		/// properties are written.
		/// </summary>
		[XmlIgnore()]
		public override System.Collections.Generic.Dictionary<string,object> Items
		{
			get
			{
				// The dictionary is built only when the cache is null, either on first access or
				// after a setter cleared it; callers get the same instance until the next change.
				if(_items == null)
				{
					_items = new System.Collections.Generic.Dictionary<string,object>();
					// Values are boxed copies of the fields at build time, so changing an entry in
					// the returned dictionary does not write back to the line.
					_items.Add("PosID", _posID);
					_items.Add("TillNum", _tillNum);
					_items.Add("BillNum", _billNum);
					_items.Add("PosBatchID", _posBatchID);
					_items.Add("SerialNum", _serialNum);
					_items.Add("TenderCode", _tenderCode);
					_items.Add("TenderName", _tenderName);
					_items.Add("TenderSubCode", _tenderSubCode);
					_items.Add("TenderSubName", _tenderSubName);
					_items.Add("TotalAmount", _totalAmount);
					_items.Add("Bank", _bank);
					_items.Add("Branch", _branch);
					_items.Add("Account", _account);
					_items.Add("CheckSerial", _checkSerial);
					_items.Add("DateValue", _dateValue);
					_items.Add("Approval", _approval);
					_items.Add("ApprovalEx", _approvalEx);
					_items.Add("ApprovalType", _approvalType);
				}
				return _items;
			}
		}
		#endregion

		/// <summary>
		/// Right way to get an empty Object
		/// </summary>
		public static TicketCheckLine Empty
		{
			get
			{
			    // Only the first read builds the instance; every later call returns that same
			    // object, so a change made through its setters is seen by all later callers of
			    // Empty.
			    if (_empty == null)
                {
  					_empty = new TicketCheckLine();
					// Values go through the setters, so each one raises OnPropertyChanged on the
					// new instance; since the default constructor leaves strings null, the null
					// string assignments compare equal and raise nothing.
					_empty.PosID = int.MinValue;
					_empty.TillNum = int.MinValue;
					_empty.BillNum = int.MinValue;
					_empty.PosBatchID = int.MinValue;
					_empty.SerialNum = int.MinValue;
					_empty.TenderCode = int.MinValue;
					_empty.TenderName = null;
					_empty.TenderSubCode = int.MinValue;
					_empty.TenderSubName = null;
					// decimal.MinValue marks an absent amount, matching the dictionary
					// constructor's fallback.
					_empty.TotalAmount = decimal.MinValue;
					_empty.Bank = int.MinValue;
					_empty.Branch = int.MinValue;
					_empty.Account = int.MinValue;
					_empty.CheckSerial = int.MinValue;
					_empty.DateValue = RENVATEC.Utilities.MxConstants.DATETIME_NULL;
					_empty.Approval = null;
					_empty.ApprovalEx = null;
					_empty.ApprovalType = null;
                }

				return _empty;
			}
		}

        /// <summary>
        /// A new collection is built on each call, listing the public properties by name in the
        /// same order as the Items keys and the record indexes.
        /// </summary>
        public static RENVATEC.Utilities.PropertyInfoCollection PropertyInformation()
        {
            RENVATEC.Utilities.PropertyInfoCollection collection=new  RENVATEC.Utilities.PropertyInfoCollection();
 			Type t = typeof(TicketCheckLine);
			// Type.GetProperty returns null when no public property has that name, so renaming a
			// property without updating its string here adds a null entry.
			collection.Add(t.GetProperty("PosID"));
			collection.Add(t.GetProperty("TillNum"));
			collection.Add(t.GetProperty("BillNum"));
			collection.Add(t.GetProperty("PosBatchID"));
			collection.Add(t.GetProperty("SerialNum"));
			collection.Add(t.GetProperty("TenderCode"));
			collection.Add(t.GetProperty("TenderName"));
			collection.Add(t.GetProperty("TenderSubCode"));
			collection.Add(t.GetProperty("TenderSubName"));
			collection.Add(t.GetProperty("TotalAmount"));
			collection.Add(t.GetProperty("Bank"));
			collection.Add(t.GetProperty("Branch"));
			collection.Add(t.GetProperty("Account"));
			collection.Add(t.GetProperty("CheckSerial"));
			collection.Add(t.GetProperty("DateValue"));
			collection.Add(t.GetProperty("Approval"));
			collection.Add(t.GetProperty("ApprovalEx"));
			collection.Add(t.GetProperty("ApprovalType"));

           return collection;
        }

        public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
        {
            // Readers use exactly the same property list as PropertyInformation, and each call
            // gets a fresh collection.
            return PropertyInformation();
        }

   }
}
