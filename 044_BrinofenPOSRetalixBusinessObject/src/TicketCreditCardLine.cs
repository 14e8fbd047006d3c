/*
 * Holds one row taken from a RetalixRecordInfo as 49 typed fields, read from record positions 4 to
 * 52, and exposes them as change-notifying properties. RecordHandler builds a line from the record
 * and appends it to the TranslatedData bucket whose key matches the line, and returns false when
 * no key matches. Each setter that changes a value raises OnPropertyChanged and drops the lazily
 * built Items dictionary, which is rebuilt on its next read. A line can also be built from
 * explicit values or from a dictionary keyed by property name, while Empty is one shared instance
 * filled with marker values such as int.MinValue and null. PropertyInformation and
 * ReaderPropertyInformation list the same 49 properties by reflection in record-position order.
 */
namespace Brinofen.POS.Retalix.BusinessObjects
{
	using System;
	using System.Data;
	using System.Collections;
	using System.Collections.Generic;
	using System.IO;
	using System.Xml.Serialization;
	using System.Diagnostics;
	using System.Reflection;
	using Brinofen.Common.Data;
	using Brinofen.POS.Retalix.BusinessObjects.Interfaces;

	/// <summary>
	/// Class: TicketCreditCardLine
	/// Inherits from: <see cref="RetalixLineBase" />
	/// File Name: TicketCreditCardLine.cs, Date: 6/22/2022
	/// </summary>
	[Serializable]
	public class TicketCreditCardLine : RetalixLineBase
	{

		/// <summary>
		/// The internal variable for property PosID.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _posID;

		/// <summary>
		/// The internal variable for property TillNum.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tillNum;

		/// <summary>
		/// The internal variable for property BillNum.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _billNum;

		/// <summary>
		/// The internal variable for property PosBatchID.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _posBatchID;

		/// <summary>
		/// The internal variable for property SerialNum.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _serialNum;

		/// <summary>
		/// The internal variable for property TenderCode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tenderCode;

		/// <summary>
		/// The internal variable for property TenderName.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _tenderName;

		/// <summary>
		/// The internal variable for property TenderSubCode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tenderSubCode;

		/// <summary>
		/// The internal variable for property TenderSubName.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _tenderSubName;

		/// <summary>
		/// The internal variable for property TotalAmount.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _totalAmount;

		/// <summary>
		/// The internal variable for property CreditCardnumber.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _creditCardnumber;

		/// <summary>
		/// The internal variable for property FirstPaymentAmount.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _firstPaymentAmount;

		/// <summary>
		/// The internal variable for property OtherPaymentsAmount.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _otherPaymentsAmount;

		/// <summary>
		/// The internal variable for property NumberOfPayments.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _numberOfPayments;

		/// <summary>
		/// The internal variable for property DealCode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _dealCode;

		/// <summary>
		/// The internal variable for property Currencytype.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _currencytype;

		/// <summary>
		/// The internal variable for property Merchant.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _merchant;

		/// <summary>
		/// The internal variable for property ApprovalCode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _approvalCode;

		/// <summary>
		/// The internal variable for property ValidDate.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _validDate;

		/// <summary>
		/// The internal variable for property TransmitMode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _transmitMode;

		/// <summary>
		/// The internal variable for property TransmitDate.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _transmitDate;

		/// <summary>
		/// The internal variable for property TransmitTime.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _transmitTime;

		/// <summary>
		/// The internal variable for property Reference.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _reference;

		/// <summary>
		/// The internal variable for property PMNTID.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _pMNTID;

		/// <summary>
		/// The internal variable for property LongCardNumber.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _longCardNumber;

		/// <summary>
		/// The internal variable for property SubCardType.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _subCardType;

		/// <summary>
		/// The internal variable for property TerminalNumber.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _terminalNumber;

		/// <summary>
		/// The internal variable for property PinPadSerialNumber.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _pinPadSerialNumber;

		/// <summary>
		/// The internal variable for property ExpirationDate.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _expirationDate;

		/// <summary>
		/// The internal variable for property ISOCode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _iSOCode;

		/// <summary>
		/// The internal variable for property BankResponseCode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _bankResponseCode;

		/// <summary>
		/// The internal variable for property VehicleId.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _vehicleId;

		/// <summary>
		/// The internal variable for property DriverId.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _driverId;

		/// <summary>
		/// The internal variable for property Odometer.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _odometer;

		/// <summary>
		/// The internal variable for property UnitId.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _unitId;

		/// <summary>
		/// The internal variable for property PointsSaleAmount.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _pointsSaleAmount;

		/// <summary>
		/// The internal variable for property Corporatecardflag.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _corporatecardflag;

		/// <summary>
		/// The internal variable for property CompanyExternalCode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _companyExternalCode;

		/// <summary>
		/// The internal variable for property CompanyName.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _companyName;

		/// <summary>
		/// The internal variable for property TransactionSequence.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _transactionSequence;

		/// <summary>
		/// The internal variable for property CreditCardEncryptedNumber.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _creditCardEncryptedNumber;

		/// <summary>
		/// The internal variable for property CreditType.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _creditType;

		/// <summary>
		/// The internal variable for property ClubCode.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _clubCode;

		/// <summary>
		/// The internal variable for property EPSTenderkey.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _ePSTenderkey;

		/// <summary>
		/// The internal variable for property EPSBatchID.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _ePSBatchID;

		/// <summary>
		/// The internal variable for property ReferenceExtended.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _referenceExtended;

		/// <summary>
		/// The internal variable for property ApprovalEx.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _approvalEx;

		/// <summary>
		/// The internal variable for property ApprovalType.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _approvalType;

		/// <summary>
		/// The internal variable for property FSAtenderindicator.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _fSAtenderindicator;

		/// <summary>
		/// The internal static variable for the object used to supply default values for properties.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static TicketCreditCardLine _empty;

		/// <summary>
		/// The cached dictionary for property Items.
		/// </summary>
		private Dictionary<string, object> _items;

		/// <summary>
		/// Defines the fields in the Data Reader
		/// </summary>
		private enum TicketCreditCardLineIndex
		{
			/// <summary>
			/// Values are record positions, not ordinals: the record constructor casts each member
			/// to int and passes it to GetFieldValue, so PosID reads position 4. This class never
			/// reads positions below 4; the base constructor is handed the same record first.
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
			CreditCardnumber = 14,
			FirstPaymentAmount = 15,
			OtherPaymentsAmount = 16,
			NumberOfPayments = 17,
			DealCode = 18,
			Currencytype = 19,
			Merchant = 20,
			ApprovalCode = 21,
			ValidDate = 22,
			TransmitMode = 23,
			TransmitDate = 24,
			TransmitTime = 25,
			Reference = 26,
			PMNTID = 27,
			LongCardNumber = 28,
			SubCardType = 29,
			TerminalNumber = 30,
			PinPadSerialNumber = 31,
			ExpirationDate = 32,
			ISOCode = 33,
			BankResponseCode = 34,
			VehicleId = 35,
			DriverId = 36,
			Odometer = 37,
			UnitId = 38,
			PointsSaleAmount = 39,
			Corporatecardflag = 40,
			CompanyExternalCode = 41,
			CompanyName = 42,
			TransactionSequence = 43,
			CreditCardEncryptedNumber = 44,
			CreditType = 45,
			ClubCode = 46,
			EPSTenderkey = 47,
			EPSBatchID = 48,
			ReferenceExtended = 49,
			ApprovalEx = 50,
			ApprovalType = 51,
			/// <summary>
			/// Position 52 is the last one read. A new column needs a member here plus its own
			/// field, property, record read, Items entry, Empty marker, dictionary-constructor key
			/// and PropertyInformation entry, because each of those lists the fields by hand.
			/// </summary>
			FSAtenderindicator = 52,
		}

		/// <summary>
		/// Acts as a per-record callback: returns true when the record became a line stored in
		/// data.TranslatedData and false when it was left out.
		/// </summary>
		public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
		{
			// The line is fully built before the lookup, including every field read and the
			// _transactionID assignment, even when it is then discarded.
			TicketCreditCardLine line = new TicketCreditCardLine(record);
			// The new line itself is the lookup key, so it lands only in a bucket whose key
			// TranslatedData treats as equal to it.
			if (data.TranslatedData.ContainsKey(line))
			{
				// Reading through the indexer appends to the collection already stored under the
				// matching key; this method never adds a new key to TranslatedData.
				data.TranslatedData[line].Add(line);
				return true;
			}
			// With no matching key the line is not stored anywhere and goes out of scope when the
			// method returns.
			return false;
		}

		/// <summary>
		/// Constructor to build an object from a RetalixRecord 
		/// Table: TICKET_CREDITCARDLINE
		/// </summary>
		public TicketCreditCardLine(RetalixRecordInfo record) : base(record)
		{
			// The base constructor has already run with the same record. Each read passes a
			// position from TicketCreditCardLineIndex and a fallback of 0, string.Empty,
			// decimal.Zero or DateTime.MinValue. Empty and the dictionary constructor use
			// int.MinValue, null, decimal.MinValue and DATETIME_NULL instead, so the fallback
			// passed here for PosID is 0 while Empty.PosID is int.MinValue. Fields are written
			// straight through out parameters, so no OnPropertyChanged fires and _items stays
			// null.
			record.GetFieldValue((int)TicketCreditCardLineIndex.PosID, out this._posID, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TillNum, out this._tillNum, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.BillNum, out this._billNum, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.PosBatchID, out this._posBatchID, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.SerialNum, out this._serialNum, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TenderCode, out this._tenderCode, 0);
			// Strings use string.Empty as fallback here, while Empty and the dictionary
			// constructor use null; the setters treat null and the empty string as different
			// values, so assigning "" over null notifies.
			record.GetFieldValue((int)TicketCreditCardLineIndex.TenderName, out this._tenderName, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TenderSubCode, out this._tenderSubCode, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TenderSubName, out this._tenderSubName, string.Empty);
			// Amounts pass decimal.Zero as fallback, against decimal.MinValue in Empty and in the
			// dictionary constructor.
			record.GetFieldValue((int)TicketCreditCardLineIndex.TotalAmount, out this._totalAmount, decimal.Zero);
			record.GetFieldValue((int)TicketCreditCardLineIndex.CreditCardnumber, out this._creditCardnumber, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.FirstPaymentAmount, out this._firstPaymentAmount, decimal.Zero);
			record.GetFieldValue((int)TicketCreditCardLineIndex.OtherPaymentsAmount, out this._otherPaymentsAmount, decimal.Zero);
			record.GetFieldValue((int)TicketCreditCardLineIndex.NumberOfPayments, out this._numberOfPayments, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.DealCode, out this._dealCode, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.Currencytype, out this._currencytype, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.Merchant, out this._merchant, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.ApprovalCode, out this._approvalCode, string.Empty);
			// Dates pass DateTime.MinValue as fallback here, not the DATETIME_NULL marker that
			// Empty holds.
			record.GetFieldValue((int)TicketCreditCardLineIndex.ValidDate, out this._validDate, DateTime.MinValue);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TransmitMode, out this._transmitMode, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TransmitDate, out this._transmitDate, DateTime.MinValue);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TransmitTime, out this._transmitTime, DateTime.MinValue);
			record.GetFieldValue((int)TicketCreditCardLineIndex.Reference, out this._reference, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.PMNTID, out this._pMNTID, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.LongCardNumber, out this._longCardNumber, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.SubCardType, out this._subCardType, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TerminalNumber, out this._terminalNumber, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.PinPadSerialNumber, out this._pinPadSerialNumber, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.ExpirationDate, out this._expirationDate, DateTime.MinValue);
			record.GetFieldValue((int)TicketCreditCardLineIndex.ISOCode, out this._iSOCode, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.BankResponseCode, out this._bankResponseCode, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.VehicleId, out this._vehicleId, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.DriverId, out this._driverId, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.Odometer, out this._odometer, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.UnitId, out this._unitId, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.PointsSaleAmount, out this._pointsSaleAmount, decimal.Zero);
			record.GetFieldValue((int)TicketCreditCardLineIndex.Corporatecardflag, out this._corporatecardflag, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.CompanyExternalCode, out this._companyExternalCode, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.CompanyName, out this._companyName, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.TransactionSequence, out this._transactionSequence, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.CreditCardEncryptedNumber, out this._creditCardEncryptedNumber, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.CreditType, out this._creditType, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.ClubCode, out this._clubCode, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.EPSTenderkey, out this._ePSTenderkey, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.EPSBatchID, out this._ePSBatchID, 0);
			record.GetFieldValue((int)TicketCreditCardLineIndex.ReferenceExtended, out this._referenceExtended, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.ApprovalEx, out this._approvalEx, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.ApprovalType, out this._approvalType, string.Empty);
			record.GetFieldValue((int)TicketCreditCardLineIndex.FSAtenderindicator, out this._fSAtenderindicator, string.Empty);
			// Runs after all reads, so TillNum already holds position 5; a record whose position 5
			// holds 17 gives _transactionID 17. The read goes through the virtual TillNum getter,
			// so a derived class that overrides it changes what is stored. Later changes to
			// TillNum do not update _transactionID, and the other constructors never set it.
			_transactionID = this.TillNum;
		}

		/// <summary>
		/// Convert to a SalesMainList
		/// </summary>
		/// <param name="header">RenvatecHeaderFile line</param>
		/// <returns>SalesMainList</returns>
		public override SalesMainList ToSalesMain(IRetalixHeader header)
		{
			// Returns a newly constructed SalesMainList; neither header nor any field of this line
			// is read, so the result carries only what SalesMainList's parameterless constructor
			// sets.
			return new SalesMainList();
		}

		#region System Accessor Properties

		/// <summary>
		/// Property: PosID
		/// POS id.
		/// </summary>
		public virtual int PosID
		{
			// Returns the stored field directly; nothing is recomputed or read from the record
			// again.
			get
			{
				return _posID;
			}
			set
			{
				// For an int field the null tests are never true, so the condition reduces to
				// !_posID.Equals(value): setting 42 over 42 does nothing, while 42 over 7 stores,
				// notifies and clears the cache. Every int property below follows this same
				// pattern.
				if (((_posID == null) && (value != null))
							|| ((value != null)
							&& (!(_posID.Equals(value)))
							|| ((value == null)
							&& (_posID != null))))
				{
					// The field is written before the notification, so handlers reading PosID see
					// the new value.
					_posID = value;
					// The literal matches the property name, its Items key and its
					// PropertyInformation entry; renaming the property means changing each of
					// these strings by hand.
					OnPropertyChanged("PosID");
					// The cache is cleared only after OnPropertyChanged returns, so a handler that
					// reads Items during the notification gets the dictionary cached before this
					// change, if one existed; the first read after the setter rebuilds it.
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TillNum
		/// The till number.
		/// </summary>
		public virtual int TillNum
		{
			get
			{
				return _tillNum;
			}
			set
			{
				// Read from position 5 with fallback 0; Empty and the dictionary constructor use
				// int.MinValue. Only a change of value notifies, as with PosID.
				if (((_tillNum == null) && (value != null))
							|| ((value != null)
							&& (!(_tillNum.Equals(value)))
							|| ((value == null)
							&& (_tillNum != null))))
				{
					// Storing a new TillNum leaves _transactionID as the record constructor set
					// it; the setter touches only _tillNum, the notification and the cache.
					_tillNum = value;
					OnPropertyChanged("TillNum");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: BillNum
		/// Sales transaction number.
		/// </summary>
		public virtual int BillNum
		{
			get
			{
				return _billNum;
			}
			set
			{
				// Read from position 6 with fallback 0; Empty holds int.MinValue, which is also
				// the fallback the dictionary constructor passes for the BillNum key.
				if (((_billNum == null) && (value != null))
							|| ((value != null)
							&& (!(_billNum.Equals(value)))
							|| ((value == null)
							&& (_billNum != null))))
				{
					_billNum = value;
					OnPropertyChanged("BillNum");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: PosBatchID
		/// POS table search id.
		/// </summary>
		public virtual int PosBatchID
		{
			get
			{
				return _posBatchID;
			}
			set
			{
				// Position 7, with fallback 0 from the record and int.MinValue in Empty; assigning
				// int.MinValue to a record-built line whose value is 0 counts as a change and
				// notifies.
				if (((_posBatchID == null) && (value != null))
							|| ((value != null)
							&& (!(_posBatchID.Equals(value)))
							|| ((value == null)
							&& (_posBatchID != null))))
				{
					_posBatchID = value;
					OnPropertyChanged("PosBatchID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: SerialNum
		/// </summary>
		public virtual int SerialNum
		{
			get
			{
				return _serialNum;
			}
			set
			{
				// Position 8. Setting SerialNum to the value it already holds, for example 3 over
				// 3, raises nothing and keeps any cached Items dictionary.
				if (((_serialNum == null) && (value != null))
							|| ((value != null)
							&& (!(_serialNum.Equals(value)))
							|| ((value == null)
							&& (_serialNum != null))))
				{
					_serialNum = value;
					OnPropertyChanged("SerialNum");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TenderCode
		/// </summary>
		public virtual int TenderCode
		{
			get
			{
				return _tenderCode;
			}
			set
			{
				// Position 9, fallback 0; TenderCode and TenderSubCode are separate fields, and
				// nothing in this class ties one to the other.
				if (((_tenderCode == null) && (value != null))
							|| ((value != null)
							&& (!(_tenderCode.Equals(value)))
							|| ((value == null)
							&& (_tenderCode != null))))
				{
					_tenderCode = value;
					OnPropertyChanged("TenderCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TenderName
		/// </summary>
		public virtual string TenderName
		{
			get
			{
				return _tenderName;
			}
			set
			{
				// For strings all three tests matter: null to "A" notifies through the first test,
				// "A" to "a" through the ordinal, case-sensitive Equals, and "A" to null through
				// the last; null to null fails every test and does nothing. A null _tenderName
				// with a non-null value is caught by the first test, and with a null value the
				// Equals test is skipped, so Equals is never called on a null field.
				if (((_tenderName == null) && (value != null))
							|| ((value != null)
							&& (!(_tenderName.Equals(value)))
							|| ((value == null)
							&& (_tenderName != null))))
				{
					_tenderName = value;
					OnPropertyChanged("TenderName");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TenderSubCode
		/// </summary>
		public virtual int TenderSubCode
		{
			get
			{
				return _tenderSubCode;
			}
			set
			{
				// Position 11, fallback 0; int.MinValue in Empty and from the dictionary
				// constructor.
				if (((_tenderSubCode == null) && (value != null))
							|| ((value != null)
							&& (!(_tenderSubCode.Equals(value)))
							|| ((value == null)
							&& (_tenderSubCode != null))))
				{
					_tenderSubCode = value;
					OnPropertyChanged("TenderSubCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TenderSubName
		/// </summary>
		public virtual string TenderSubName
		{
			get
			{
				return _tenderSubName;
			}
			set
			{
				// Position 12 with string.Empty fallback; on a line whose TenderSubName is null,
				// assigning string.Empty counts as a change and notifies.
				if (((_tenderSubName == null) && (value != null))
							|| ((value != null)
							&& (!(_tenderSubName.Equals(value)))
							|| ((value == null)
							&& (_tenderSubName != null))))
				{
					_tenderSubName = value;
					OnPropertyChanged("TenderSubName");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TotalAmount
		/// total payment amount
		/// </summary>
		public virtual decimal TotalAmount
		{
			// Returns the decimal with the scale it was last stored with, since equal values of a
			// different scale are never written over it.
			get
			{
				return _totalAmount;
			}
			set
			{
				// decimal.Equals compares value, not scale, so 12.50m over 12.5m is no change:
				// nothing is stored or raised and the field keeps 12.5m, which formats without the
				// trailing zero. Position 13, fallback decimal.Zero; Empty holds decimal.MinValue.
				if (((_totalAmount == null) && (value != null))
							|| ((value != null)
							&& (!(_totalAmount.Equals(value)))
							|| ((value == null)
							&& (_totalAmount != null))))
				{
					_totalAmount = value;
					OnPropertyChanged("TotalAmount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: CreditCardnumber
		/// </summary>
		public virtual string CreditCardnumber
		{
			get
			{
				return _creditCardnumber;
			}
			set
			{
				// Position 14, string.Empty fallback; the comparison is ordinal, so values
				// differing only in letter case or by one space count as changes.
				if (((_creditCardnumber == null) && (value != null))
							|| ((value != null)
							&& (!(_creditCardnumber.Equals(value)))
							|| ((value == null)
							&& (_creditCardnumber != null))))
				{
					_creditCardnumber = value;
					OnPropertyChanged("CreditCardnumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: FirstPaymentAmount
		/// </summary>
		public virtual decimal FirstPaymentAmount
		{
			get
			{
				return _firstPaymentAmount;
			}
			set
			{
				// Position 15, decimal.Zero fallback; stored independently of TotalAmount, and the
				// setter checks only for a change of value, so 0.1m over 0.10m does nothing.
				if (((_firstPaymentAmount == null) && (value != null))
							|| ((value != null)
							&& (!(_firstPaymentAmount.Equals(value)))
							|| ((value == null)
							&& (_firstPaymentAmount != null))))
				{
					_firstPaymentAmount = value;
					OnPropertyChanged("FirstPaymentAmount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: OtherPaymentsAmount
		/// </summary>
		public virtual decimal OtherPaymentsAmount
		{
			get
			{
				return _otherPaymentsAmount;
			}
			set
			{
				// Position 16 with decimal.Zero fallback and decimal.MinValue in Empty and the
				// dictionary constructor; nothing here relates it to FirstPaymentAmount or
				// NumberOfPayments.
				if (((_otherPaymentsAmount == null) && (value != null))
							|| ((value != null)
							&& (!(_otherPaymentsAmount.Equals(value)))
							|| ((value == null)
							&& (_otherPaymentsAmount != null))))
				{
					_otherPaymentsAmount = value;
					OnPropertyChanged("OtherPaymentsAmount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: NumberOfPayments
		/// </summary>
		public virtual int NumberOfPayments
		{
			get
			{
				return _numberOfPayments;
			}
			set
			{
				// Position 17, fallback 0. Any int is accepted, including 0 and negatives such as
				// the int.MinValue marker Empty uses.
				if (((_numberOfPayments == null) && (value != null))
							|| ((value != null)
							&& (!(_numberOfPayments.Equals(value)))
							|| ((value == null)
							&& (_numberOfPayments != null))))
				{
					_numberOfPayments = value;
					OnPropertyChanged("NumberOfPayments");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: DealCode
		/// </summary>
		public virtual int DealCode
		{
			get
			{
				return _dealCode;
			}
			set
			{
				// Position 18, fallback 0; int.MinValue in Empty and from the dictionary
				// constructor.
				if (((_dealCode == null) && (value != null))
							|| ((value != null)
							&& (!(_dealCode.Equals(value)))
							|| ((value == null)
							&& (_dealCode != null))))
				{
					_dealCode = value;
					OnPropertyChanged("DealCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: Currencytype
		/// </summary>
		public virtual int Currencytype
		{
			get
			{
				return _currencytype;
			}
			set
			{
				// Position 19, fallback 0; kept as a plain int, with no lookup or mapping in this
				// class.
				if (((_currencytype == null) && (value != null))
							|| ((value != null)
							&& (!(_currencytype.Equals(value)))
							|| ((value == null)
							&& (_currencytype != null))))
				{
					_currencytype = value;
					OnPropertyChanged("Currencytype");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: Merchant
		/// </summary>
		public virtual int Merchant
		{
			get
			{
				return _merchant;
			}
			set
			{
				// Position 20, fallback 0; int.MinValue in Empty and from the dictionary
				// constructor.
				if (((_merchant == null) && (value != null))
							|| ((value != null)
							&& (!(_merchant.Equals(value)))
							|| ((value == null)
							&& (_merchant != null))))
				{
					_merchant = value;
					OnPropertyChanged("Merchant");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: ApprovalCode
		/// </summary>
		public virtual string ApprovalCode
		{
			get
			{
				return _approvalCode;
			}
			set
			{
				// Position 21, fallback string.Empty; Empty and the dictionary constructor use
				// null instead.
				if (((_approvalCode == null) && (value != null))
							|| ((value != null)
							&& (!(_approvalCode.Equals(value)))
							|| ((value == null)
							&& (_approvalCode != null))))
				{
					_approvalCode = value;
					OnPropertyChanged("ApprovalCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: ValidDate
		/// </summary>
		public virtual DateTime ValidDate
		{
			get
			{
				return _validDate;
			}
			set
			{
				// DateTime.Equals compares ticks only, so a value with the same ticks but a
				// different Kind counts as no change and the field keeps its old Kind. Position
				// 22, fallback DateTime.MinValue; Empty holds DATETIME_NULL.
				if (((_validDate == null) && (value != null))
							|| ((value != null)
							&& (!(_validDate.Equals(value)))
							|| ((value == null)
							&& (_validDate != null))))
				{
					_validDate = value;
					OnPropertyChanged("ValidDate");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TransmitMode
		/// </summary>
		public virtual int TransmitMode
		{
			get
			{
				return _transmitMode;
			}
			set
			{
				// Position 23, fallback 0; int.MinValue in Empty.
				if (((_transmitMode == null) && (value != null))
							|| ((value != null)
							&& (!(_transmitMode.Equals(value)))
							|| ((value == null)
							&& (_transmitMode != null))))
				{
					_transmitMode = value;
					OnPropertyChanged("TransmitMode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TransmitDate
		/// </summary>
		public virtual DateTime TransmitDate
		{
			get
			{
				return _transmitDate;
			}
			set
			{
				// Position 24, fallback DateTime.MinValue. TransmitDate and TransmitTime are read
				// into separate fields, and this class never combines them.
				if (((_transmitDate == null) && (value != null))
							|| ((value != null)
							&& (!(_transmitDate.Equals(value)))
							|| ((value == null)
							&& (_transmitDate != null))))
				{
					_transmitDate = value;
					OnPropertyChanged("TransmitDate");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TransmitTime
		/// </summary>
		public virtual DateTime TransmitTime
		{
			get
			{
				return _transmitTime;
			}
			set
			{
				// Position 25, fallback DateTime.MinValue; a change in the date part alone, with
				// the same time of day, still differs in ticks and notifies.
				if (((_transmitTime == null) && (value != null))
							|| ((value != null)
							&& (!(_transmitTime.Equals(value)))
							|| ((value == null)
							&& (_transmitTime != null))))
				{
					_transmitTime = value;
					OnPropertyChanged("TransmitTime");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: Reference
		/// </summary>
		public virtual int Reference
		{
			get
			{
				return _reference;
			}
			set
			{
				// Position 26, fallback 0; an int, separate from the string ReferenceExtended read
				// from position 49.
				if (((_reference == null) && (value != null))
							|| ((value != null)
							&& (!(_reference.Equals(value)))
							|| ((value == null)
							&& (_reference != null))))
				{
					_reference = value;
					OnPropertyChanged("Reference");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: PMNTID
		/// </summary>
		public virtual int PMNTID
		{
			get
			{
				return _pMNTID;
			}
			set
			{
				// Position 27, fallback 0; int.MinValue in Empty and from the dictionary
				// constructor.
				if (((_pMNTID == null) && (value != null))
							|| ((value != null)
							&& (!(_pMNTID.Equals(value)))
							|| ((value == null)
							&& (_pMNTID != null))))
				{
					_pMNTID = value;
					OnPropertyChanged("PMNTID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: LongCardNumber
		/// </summary>
		public virtual string LongCardNumber
		{
			get
			{
				return _longCardNumber;
			}
			set
			{
				// Position 28, fallback string.Empty; no length or format is checked, so any
				// string, including null, is stored.
				if (((_longCardNumber == null) && (value != null))
							|| ((value != null)
							&& (!(_longCardNumber.Equals(value)))
							|| ((value == null)
							&& (_longCardNumber != null))))
				{
					_longCardNumber = value;
					OnPropertyChanged("LongCardNumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: SubCardType
		/// </summary>
		public virtual string SubCardType
		{
			get
			{
				return _subCardType;
			}
			set
			{
				// Position 29, fallback string.Empty; held as a string, unlike the int CreditType
				// at position 45.
				if (((_subCardType == null) && (value != null))
							|| ((value != null)
							&& (!(_subCardType.Equals(value)))
							|| ((value == null)
							&& (_subCardType != null))))
				{
					_subCardType = value;
					OnPropertyChanged("SubCardType");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TerminalNumber
		/// </summary>
		public virtual int TerminalNumber
		{
			get
			{
				return _terminalNumber;
			}
			set
			{
				// Position 30, fallback 0; int.MinValue in Empty and from the dictionary
				// constructor.
				if (((_terminalNumber == null) && (value != null))
							|| ((value != null)
							&& (!(_terminalNumber.Equals(value)))
							|| ((value == null)
							&& (_terminalNumber != null))))
				{
					_terminalNumber = value;
					OnPropertyChanged("TerminalNumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: PinPadSerialNumber
		/// </summary>
		public virtual string PinPadSerialNumber
		{
			get
			{
				return _pinPadSerialNumber;
			}
			set
			{
				// Position 31, fallback string.Empty; the comparison is ordinal, so a value with
				// trailing spaces differs from the trimmed one and notifies.
				if (((_pinPadSerialNumber == null) && (value != null))
							|| ((value != null)
							&& (!(_pinPadSerialNumber.Equals(value)))
							|| ((value == null)
							&& (_pinPadSerialNumber != null))))
				{
					_pinPadSerialNumber = value;
					OnPropertyChanged("PinPadSerialNumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: ExpirationDate
		/// </summary>
		public virtual DateTime ExpirationDate
		{
			get
			{
				return _expirationDate;
			}
			set
			{
				// Position 32, fallback DateTime.MinValue; Empty holds DATETIME_NULL. On a fresh
				// line from the parameterless constructor the field is default(DateTime), so
				// assigning DateTime.MinValue, which has the same ticks, raises nothing.
				if (((_expirationDate == null) && (value != null))
							|| ((value != null)
							&& (!(_expirationDate.Equals(value)))
							|| ((value == null)
							&& (_expirationDate != null))))
				{
					_expirationDate = value;
					OnPropertyChanged("ExpirationDate");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: ISOCode
		/// </summary>
		public virtual string ISOCode
		{
			get
			{
				return _iSOCode;
			}
			set
			{
				// Position 33, fallback string.Empty; held as a string and never parsed in this
				// class.
				if (((_iSOCode == null) && (value != null))
							|| ((value != null)
							&& (!(_iSOCode.Equals(value)))
							|| ((value == null)
							&& (_iSOCode != null))))
				{
					_iSOCode = value;
					OnPropertyChanged("ISOCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: BankResponseCode
		/// </summary>
		public virtual string BankResponseCode
		{
			get
			{
				return _bankResponseCode;
			}
			set
			{
				// Position 34, fallback string.Empty; kept as text, so "00" and "0" are distinct
				// values and switching between them notifies.
				if (((_bankResponseCode == null) && (value != null))
							|| ((value != null)
							&& (!(_bankResponseCode.Equals(value)))
							|| ((value == null)
							&& (_bankResponseCode != null))))
				{
					_bankResponseCode = value;
					OnPropertyChanged("BankResponseCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: VehicleId
		/// </summary>
		public virtual string VehicleId
		{
			get
			{
				return _vehicleId;
			}
			set
			{
				// Position 35, fallback string.Empty; null in Empty.
				if (((_vehicleId == null) && (value != null))
							|| ((value != null)
							&& (!(_vehicleId.Equals(value)))
							|| ((value == null)
							&& (_vehicleId != null))))
				{
					_vehicleId = value;
					OnPropertyChanged("VehicleId");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: DriverId
		/// </summary>
		public virtual string DriverId
		{
			get
			{
				return _driverId;
			}
			set
			{
				// Position 36, fallback string.Empty; null in Empty and from the dictionary
				// constructor.
				if (((_driverId == null) && (value != null))
							|| ((value != null)
							&& (!(_driverId.Equals(value)))
							|| ((value == null)
							&& (_driverId != null))))
				{
					_driverId = value;
					OnPropertyChanged("DriverId");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: Odometer
		/// </summary>
		public virtual int Odometer
		{
			get
			{
				return _odometer;
			}
			set
			{
				// Position 37, fallback 0; any int is stored with no range check, so negative
				// values are kept as given.
				if (((_odometer == null) && (value != null))
							|| ((value != null)
							&& (!(_odometer.Equals(value)))
							|| ((value == null)
							&& (_odometer != null))))
				{
					_odometer = value;
					OnPropertyChanged("Odometer");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: UnitId
		/// </summary>
		public virtual string UnitId
		{
			get
			{
				return _unitId;
			}
			set
			{
				// Position 38, fallback string.Empty; null in Empty.
				if (((_unitId == null) && (value != null))
							|| ((value != null)
							&& (!(_unitId.Equals(value)))
							|| ((value == null)
							&& (_unitId != null))))
				{
					_unitId = value;
					OnPropertyChanged("UnitId");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: PointsSaleAmount
		/// </summary>
		public virtual decimal PointsSaleAmount
		{
			get
			{
				return _pointsSaleAmount;
			}
			set
			{
				// Position 39, fallback decimal.Zero and decimal.MinValue in Empty; equal values
				// of different scale, such as 5m and 5.00m, do not notify.
				if (((_pointsSaleAmount == null) && (value != null))
							|| ((value != null)
							&& (!(_pointsSaleAmount.Equals(value)))
							|| ((value == null)
							&& (_pointsSaleAmount != null))))
				{
					_pointsSaleAmount = value;
					OnPropertyChanged("PointsSaleAmount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: Corporatecardflag
		/// </summary>
		public virtual int Corporatecardflag
		{
			get
			{
				return _corporatecardflag;
			}
			set
			{
				// Position 40, fallback 0; held as an int, so any value is stored, not only 0 or
				// 1.
				if (((_corporatecardflag == null) && (value != null))
							|| ((value != null)
							&& (!(_corporatecardflag.Equals(value)))
							|| ((value == null)
							&& (_corporatecardflag != null))))
				{
					_corporatecardflag = value;
					OnPropertyChanged("Corporatecardflag");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: CompanyExternalCode
		/// </summary>
		public virtual int CompanyExternalCode
		{
			get
			{
				return _companyExternalCode;
			}
			set
			{
				// Position 41, fallback 0; int.MinValue in Empty. Independent of CompanyName at
				// position 42.
				if (((_companyExternalCode == null) && (value != null))
							|| ((value != null)
							&& (!(_companyExternalCode.Equals(value)))
							|| ((value == null)
							&& (_companyExternalCode != null))))
				{
					_companyExternalCode = value;
					OnPropertyChanged("CompanyExternalCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: CompanyName
		/// </summary>
		public virtual string CompanyName
		{
			get
			{
				return _companyName;
			}
			set
			{
				// Position 42, fallback string.Empty; null in Empty.
				if (((_companyName == null) && (value != null))
							|| ((value != null)
							&& (!(_companyName.Equals(value)))
							|| ((value == null)
							&& (_companyName != null))))
				{
					_companyName = value;
					OnPropertyChanged("CompanyName");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: TransactionSequence
		/// </summary>
		public virtual int TransactionSequence
		{
			get
			{
				return _transactionSequence;
			}
			set
			{
				// Position 43, fallback 0; int.MinValue in Empty and from the dictionary
				// constructor.
				if (((_transactionSequence == null) && (value != null))
							|| ((value != null)
							&& (!(_transactionSequence.Equals(value)))
							|| ((value == null)
							&& (_transactionSequence != null))))
				{
					_transactionSequence = value;
					OnPropertyChanged("TransactionSequence");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: CreditCardEncryptedNumber
		/// </summary>
		public virtual string CreditCardEncryptedNumber
		{
			get
			{
				return _creditCardEncryptedNumber;
			}
			set
			{
				// Position 44, fallback string.Empty; stored as received, with no transformation
				// in this class.
				if (((_creditCardEncryptedNumber == null) && (value != null))
							|| ((value != null)
							&& (!(_creditCardEncryptedNumber.Equals(value)))
							|| ((value == null)
							&& (_creditCardEncryptedNumber != null))))
				{
					_creditCardEncryptedNumber = value;
					OnPropertyChanged("CreditCardEncryptedNumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: CreditType
		/// </summary>
		public virtual int CreditType
		{
			get
			{
				return _creditType;
			}
			set
			{
				// Position 45, fallback 0; int.MinValue in Empty.
				if (((_creditType == null) && (value != null))
							|| ((value != null)
							&& (!(_creditType.Equals(value)))
							|| ((value == null)
							&& (_creditType != null))))
				{
					_creditType = value;
					OnPropertyChanged("CreditType");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: ClubCode
		/// </summary>
		public virtual int ClubCode
		{
			get
			{
				return _clubCode;
			}
			set
			{
				// Position 46, fallback 0; int.MinValue in Empty and from the dictionary
				// constructor.
				if (((_clubCode == null) && (value != null))
							|| ((value != null)
							&& (!(_clubCode.Equals(value)))
							|| ((value == null)
							&& (_clubCode != null))))
				{
					_clubCode = value;
					OnPropertyChanged("ClubCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: EPSTenderkey
		/// </summary>
		public virtual string EPSTenderkey
		{
			get
			{
				return _ePSTenderkey;
			}
			set
			{
				// Position 47, fallback string.Empty; the name's lower-case k is repeated exactly
				// in the OnPropertyChanged literal, the Items key and PropertyInformation, and
				// GetProperty would not find a differently cased name.
				if (((_ePSTenderkey == null) && (value != null))
							|| ((value != null)
							&& (!(_ePSTenderkey.Equals(value)))
							|| ((value == null)
							&& (_ePSTenderkey != null))))
				{
					_ePSTenderkey = value;
					OnPropertyChanged("EPSTenderkey");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: EPSBatchID
		/// </summary>
		public virtual int EPSBatchID
		{
			get
			{
				return _ePSBatchID;
			}
			set
			{
				// Position 48, fallback 0; a separate field from PosBatchID at position 7.
				if (((_ePSBatchID == null) && (value != null))
							|| ((value != null)
							&& (!(_ePSBatchID.Equals(value)))
							|| ((value == null)
							&& (_ePSBatchID != null))))
				{
					_ePSBatchID = value;
					OnPropertyChanged("EPSBatchID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: ReferenceExtended
		/// </summary>
		public virtual string ReferenceExtended
		{
			get
			{
				return _referenceExtended;
			}
			set
			{
				// Position 49, fallback string.Empty; a string, unlike the int Reference at
				// position 26.
				if (((_referenceExtended == null) && (value != null))
							|| ((value != null)
							&& (!(_referenceExtended.Equals(value)))
							|| ((value == null)
							&& (_referenceExtended != null))))
				{
					_referenceExtended = value;
					OnPropertyChanged("ReferenceExtended");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: ApprovalEx
		/// </summary>
		public virtual string ApprovalEx
		{
			get
			{
				return _approvalEx;
			}
			set
			{
				// Position 50, fallback string.Empty; independent of ApprovalCode at position 21.
				if (((_approvalEx == null) && (value != null))
							|| ((value != null)
							&& (!(_approvalEx.Equals(value)))
							|| ((value == null)
							&& (_approvalEx != null))))
				{
					_approvalEx = value;
					OnPropertyChanged("ApprovalEx");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: ApprovalType
		/// </summary>
		public virtual string ApprovalType
		{
			get
			{
				return _approvalType;
			}
			set
			{
				// Position 51, fallback string.Empty; null in Empty.
				if (((_approvalType == null) && (value != null))
							|| ((value != null)
							&& (!(_approvalType.Equals(value)))
							|| ((value == null)
							&& (_approvalType != null))))
				{
					_approvalType = value;
					OnPropertyChanged("ApprovalType");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Property: FSAtenderindicator
		/// </summary>
		public virtual string FSAtenderindicator
		{
			get
			{
				return _fSAtenderindicator;
			}
			set
			{
				// Position 52, the last one the record constructor reads, fallback string.Empty;
				// null in Empty.
				if (((_fSAtenderindicator == null) && (value != null))
							|| ((value != null)
							&& (!(_fSAtenderindicator.Equals(value)))
							|| ((value == null)
							&& (_fSAtenderindicator != null))))
				{
					_fSAtenderindicator = value;
					OnPropertyChanged("FSAtenderindicator");
					_items = null;
				}
			}
		}

		#endregion System Accessor Properties

		#region Constructors

		/// <summary>
		/// Constructor: TicketCreditCardLine
		/// </summary>
		public TicketCreditCardLine()
			: base()
		{
		}

		#endregion Constructors

		#region Explicitly Defined Constructors

		/// <summary>
		/// Constructor: TicketCreditCardLine
		/// This is the constructor that populates all available fields.
		/// </summary>
		/// <param name="posID">Value for PosID</param>
		/// <param name="tillNum">Value for TillNum</param>
		/// <param name="billNum">Value for BillNum</param>
		/// <param name="posBatchID">Value for PosBatchID</param>
		/// <param name="serialNum">Value for SerialNum</param>
		/// <param name="tenderCode">Value for TenderCode</param>
		/// <param name="tenderName">Value for TenderName</param>
		/// <param name="tenderSubCode">Value for TenderSubCode</param>
		/// <param name="tenderSubName">Value for TenderSubName</param>
		/// <param name="totalAmount">Value for TotalAmount</param>
		/// <param name="creditCardnumber">Value for CreditCardnumber</param>
		/// <param name="firstPaymentAmount">Value for FirstPaymentAmount</param>
		/// <param name="otherPaymentsAmount">Value for OtherPaymentsAmount</param>
		/// <param name="numberOfPayments">Value for NumberOfPayments</param>
		/// <param name="dealCode">Value for DealCode</param>
		/// <param name="currencytype">Value for Currencytype</param>
		/// <param name="merchant">Value for Merchant</param>
		/// <param name="approvalCode">Value for ApprovalCode</param>
		/// <param name="validDate">Value for ValidDate</param>
		/// <param name="transmitMode">Value for TransmitMode</param>
		/// <param name="transmitDate">Value for TransmitDate</param>
		/// <param name="transmitTime">Value for TransmitTime</param>
		/// <param name="reference">Value for Reference</param>
		/// <param name="pMNTID">Value for PMNTID</param>
		/// <param name="longCardNumber">Value for LongCardNumber</param>
		/// <param name="subCardType">Value for SubCardType</param>
		/// <param name="terminalNumber">Value for TerminalNumber</param>
		/// <param name="pinPadSerialNumber">Value for PinPadSerialNumber</param>
		/// <param name="expirationDate">Value for ExpirationDate</param>
		/// <param name="iSOCode">Value for ISOCode</param>
		/// <param name="bankResponseCode">Value for BankResponseCode</param>
		/// <param name="vehicleId">Value for VehicleId</param>
		/// <param name="driverId">Value for DriverId</param>
		/// <param name="odometer">Value for Odometer</param>
		/// <param name="unitId">Value for UnitId</param>
		/// <param name="pointsSaleAmount">Value for PointsSaleAmount</param>
		/// <param name="corporatecardflag">Value for Corporatecardflag</param>
		/// <param name="companyExternalCode">Value for CompanyExternalCode</param>
		/// <param name="companyName">Value for CompanyName</param>
		/// <param name="transactionSequence">Value for TransactionSequence</param>
		/// <param name="creditCardEncryptedNumber">Value for CreditCardEncryptedNumber</param>
		/// <param name="creditType">Value for CreditType</param>
		/// <param name="clubCode">Value for ClubCode</param>
		/// <param name="ePSTenderkey">Value for EPSTenderkey</param>
		/// <param name="ePSBatchID">Value for EPSBatchID</param>
		/// <param name="referenceExtended">Value for ReferenceExtended</param>
		/// <param name="approvalEx">Value for ApprovalEx</param>
		/// <param name="approvalType">Value for ApprovalType</param>
		/// <param name="fSAtenderindicator">Value for FSAtenderindicator</param>
		public TicketCreditCardLine(int posID, int tillNum, int billNum, int posBatchID, int serialNum, int tenderCode, string tenderName, int tenderSubCode, string tenderSubName, decimal totalAmount, string creditCardnumber, decimal firstPaymentAmount, decimal otherPaymentsAmount, int numberOfPayments, int dealCode, int currencytype, int merchant, string approvalCode, DateTime validDate, int transmitMode, DateTime transmitDate, DateTime transmitTime, int reference, int pMNTID, string longCardNumber, string subCardType, int terminalNumber, string pinPadSerialNumber, DateTime expirationDate, string iSOCode, string bankResponseCode, string vehicleId, string driverId, int odometer, string unitId, decimal pointsSaleAmount, int corporatecardflag, int companyExternalCode, string companyName, int transactionSequence, string creditCardEncryptedNumber, int creditType, int clubCode, string ePSTenderkey, int ePSBatchID, string referenceExtended, string approvalEx, string approvalType, string fSAtenderindicator)
			: this()
		{
			// Fields are assigned directly rather than through the setters, so no
			// OnPropertyChanged fires, _items stays null, and values, including null strings, are
			// kept exactly as passed. Unlike the record constructor, this one does not set
			// _transactionID; this() runs first and in turn runs base().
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
			this._creditCardnumber = creditCardnumber;
			this._firstPaymentAmount = firstPaymentAmount;
			this._otherPaymentsAmount = otherPaymentsAmount;
			this._numberOfPayments = numberOfPayments;
			this._dealCode = dealCode;
			this._currencytype = currencytype;
			this._merchant = merchant;
			this._approvalCode = approvalCode;
			this._validDate = validDate;
			this._transmitMode = transmitMode;
			this._transmitDate = transmitDate;
			this._transmitTime = transmitTime;
			this._reference = reference;
			this._pMNTID = pMNTID;
			this._longCardNumber = longCardNumber;
			this._subCardType = subCardType;
			this._terminalNumber = terminalNumber;
			this._pinPadSerialNumber = pinPadSerialNumber;
			this._expirationDate = expirationDate;
			this._iSOCode = iSOCode;
			this._bankResponseCode = bankResponseCode;
			this._vehicleId = vehicleId;
			this._driverId = driverId;
			this._odometer = odometer;
			this._unitId = unitId;
			this._pointsSaleAmount = pointsSaleAmount;
			this._corporatecardflag = corporatecardflag;
			this._companyExternalCode = companyExternalCode;
			this._companyName = companyName;
			this._transactionSequence = transactionSequence;
			this._creditCardEncryptedNumber = creditCardEncryptedNumber;
			this._creditType = creditType;
			this._clubCode = clubCode;
			this._ePSTenderkey = ePSTenderkey;
			this._ePSBatchID = ePSBatchID;
			this._referenceExtended = referenceExtended;
			this._approvalEx = approvalEx;
			this._approvalType = approvalType;
			this._fSAtenderindicator = fSAtenderindicator;
		}

		/// <summary>
		/// Constructor: TicketCreditCardLine
		/// </summary>
		/// <param name = "dictionary">An IDictionary with all of the objects property values.</param>
		public TicketCreditCardLine(IDictionary dictionary)
			: this()
		{
			// Keys are the property names, the same strings Items uses, so a dictionary taken from
			// another line's Items supplies every key read here. Ints fall back to int.MinValue,
			// strings to null and amounts to decimal.MinValue, as in Empty. Fields are set
			// directly, so no notification fires and _items stays null.
			this._posID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosID", int.MinValue);
			this._tillNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TillNum", int.MinValue);
			this._billNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "BillNum", int.MinValue);
			this._posBatchID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosBatchID", int.MinValue);
			this._serialNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SerialNum", int.MinValue);
			this._tenderCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TenderCode", int.MinValue);
			// Strings fall back to null here, against string.Empty in the record constructor.
			this._tenderName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "TenderName", null);
			this._tenderSubCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TenderSubCode", int.MinValue);
			this._tenderSubName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "TenderSubName", null);
			// decimal.MinValue is the fallback for every amount in this constructor.
			this._totalAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "TotalAmount", decimal.MinValue);
			this._creditCardnumber = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CreditCardnumber", null);
			this._firstPaymentAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "FirstPaymentAmount", decimal.MinValue);
			this._otherPaymentsAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "OtherPaymentsAmount", decimal.MinValue);
			this._numberOfPayments = DataHelper.TryGetValueFromDictionary<int>(dictionary, "NumberOfPayments", int.MinValue);
			this._dealCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "DealCode", int.MinValue);
			this._currencytype = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Currencytype", int.MinValue);
			this._merchant = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Merchant", int.MinValue);
			this._approvalCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ApprovalCode", null);
			// Dates fall back to RENVATEC.Utilities.MxConstants.DATETIME_NULL, not DateTime.MinValue.
			// This is the same marker Empty uses.
			this._validDate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "ValidDate", RENVATEC.Utilities.MxConstants.DATETIME_NULL);
			this._transmitMode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TransmitMode", int.MinValue);
			this._transmitDate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "TransmitDate", RENVATEC.Utilities.MxConstants.DATETIME_NULL);
			this._transmitTime = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "TransmitTime", RENVATEC.Utilities.MxConstants.DATETIME_NULL);
			this._reference = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Reference", int.MinValue);
			this._pMNTID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PMNTID", int.MinValue);
			this._longCardNumber = DataHelper.TryGetValueFromDictionary<string>(dictionary, "LongCardNumber", null);
			this._subCardType = DataHelper.TryGetValueFromDictionary<string>(dictionary, "SubCardType", null);
			this._terminalNumber = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TerminalNumber", int.MinValue);
			this._pinPadSerialNumber = DataHelper.TryGetValueFromDictionary<string>(dictionary, "PinPadSerialNumber", null);
			this._expirationDate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "ExpirationDate", RENVATEC.Utilities.MxConstants.DATETIME_NULL);
			this._iSOCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ISOCode", null);
			this._bankResponseCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "BankResponseCode", null);
			this._vehicleId = DataHelper.TryGetValueFromDictionary<string>(dictionary, "VehicleId", null);
			this._driverId = DataHelper.TryGetValueFromDictionary<string>(dictionary, "DriverId", null);
			this._odometer = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Odometer", int.MinValue);
			this._unitId = DataHelper.TryGetValueFromDictionary<string>(dictionary, "UnitId", null);
			this._pointsSaleAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "PointsSaleAmount", decimal.MinValue);
			this._corporatecardflag = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Corporatecardflag", int.MinValue);
			this._companyExternalCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "CompanyExternalCode", int.MinValue);
			this._companyName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CompanyName", null);
			this._transactionSequence = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TransactionSequence", int.MinValue);
			this._creditCardEncryptedNumber = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CreditCardEncryptedNumber", null);
			this._creditType = DataHelper.TryGetValueFromDictionary<int>(dictionary, "CreditType", int.MinValue);
			this._clubCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ClubCode", int.MinValue);
			this._ePSTenderkey = DataHelper.TryGetValueFromDictionary<string>(dictionary, "EPSTenderkey", null);
			this._ePSBatchID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "EPSBatchID", int.MinValue);
			this._referenceExtended = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ReferenceExtended", null);
			this._approvalEx = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ApprovalEx", null);
			this._approvalType = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ApprovalType", null);
			this._fSAtenderindicator = DataHelper.TryGetValueFromDictionary<string>(dictionary, "FSAtenderindicator", null);
		}

		#endregion Explicitly Defined Constructors

		#region Public Properties

		/// <summary>
		/// Property: Items
		/// Dictionary of the items contain internally within this object.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built lazily on first read and kept until a setter clears it; every constructor
				// leaves it null, so the first read after construction builds it.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					// Value-type fields are boxed into the dictionary at build time, so the
					// entries are a snapshot; the setters keep it current by discarding it rather
					// than by updating entries.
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
					_items.Add("CreditCardnumber", _creditCardnumber);
					_items.Add("FirstPaymentAmount", _firstPaymentAmount);
					_items.Add("OtherPaymentsAmount", _otherPaymentsAmount);
					_items.Add("NumberOfPayments", _numberOfPayments);
					_items.Add("DealCode", _dealCode);
					_items.Add("Currencytype", _currencytype);
					_items.Add("Merchant", _merchant);
					_items.Add("ApprovalCode", _approvalCode);
					_items.Add("ValidDate", _validDate);
					_items.Add("TransmitMode", _transmitMode);
					_items.Add("TransmitDate", _transmitDate);
					_items.Add("TransmitTime", _transmitTime);
					_items.Add("Reference", _reference);
					_items.Add("PMNTID", _pMNTID);
					_items.Add("LongCardNumber", _longCardNumber);
					_items.Add("SubCardType", _subCardType);
					_items.Add("TerminalNumber", _terminalNumber);
					_items.Add("PinPadSerialNumber", _pinPadSerialNumber);
					_items.Add("ExpirationDate", _expirationDate);
					_items.Add("ISOCode", _iSOCode);
					_items.Add("BankResponseCode", _bankResponseCode);
					_items.Add("VehicleId", _vehicleId);
					_items.Add("DriverId", _driverId);
					_items.Add("Odometer", _odometer);
					_items.Add("UnitId", _unitId);
					_items.Add("PointsSaleAmount", _pointsSaleAmount);
					_items.Add("Corporatecardflag", _corporatecardflag);
					_items.Add("CompanyExternalCode", _companyExternalCode);
					_items.Add("CompanyName", _companyName);
					_items.Add("TransactionSequence", _transactionSequence);
					_items.Add("CreditCardEncryptedNumber", _creditCardEncryptedNumber);
					_items.Add("CreditType", _creditType);
					_items.Add("ClubCode", _clubCode);
					_items.Add("EPSTenderkey", _ePSTenderkey);
					_items.Add("EPSBatchID", _ePSBatchID);
					_items.Add("ReferenceExtended", _referenceExtended);
					_items.Add("ApprovalEx", _approvalEx);
					_items.Add("ApprovalType", _approvalType);
					_items.Add("FSAtenderindicator", _fSAtenderindicator);
				}
				// The cached instance itself is returned, so changes a caller makes to it stay
				// visible through Items until a setter clears the cache; they are never written
				// back to the fields.
				return _items;
			}
		}

		/// <summary>
		/// Property: Empty
		/// The default TicketCreditCardLine object.
		/// </summary>
		public static TicketCreditCardLine Empty
		{
			get
			{
				// Built on first read and kept in the static _empty field for every later read, so
				// all callers share one instance whose properties stay writable.
				if ((TicketCreditCardLine._empty == null))
				{
					// The instance is stored in _empty before its properties are filled, so a read
					// of Empty made while the setters below run gets this same, partly filled
					// object.
					TicketCreditCardLine._empty = new TicketCreditCardLine();
					// Values go through the setters: int.MinValue differs from the new object's 0,
					// so OnPropertyChanged fires on the shared instance for each int and decimal
					// marker.
					TicketCreditCardLine._empty.PosID = int.MinValue;
					TicketCreditCardLine._empty.TillNum = int.MinValue;
					TicketCreditCardLine._empty.BillNum = int.MinValue;
					TicketCreditCardLine._empty.PosBatchID = int.MinValue;
					TicketCreditCardLine._empty.SerialNum = int.MinValue;
					TicketCreditCardLine._empty.TenderCode = int.MinValue;
					// Setting a string to null over a field that is already null passes no test in
					// the setter, so nothing is raised for these null assignments.
					TicketCreditCardLine._empty.TenderName = null;
					TicketCreditCardLine._empty.TenderSubCode = int.MinValue;
					TicketCreditCardLine._empty.TenderSubName = null;
					TicketCreditCardLine._empty.TotalAmount = decimal.MinValue;
					TicketCreditCardLine._empty.CreditCardnumber = null;
					TicketCreditCardLine._empty.FirstPaymentAmount = decimal.MinValue;
					TicketCreditCardLine._empty.OtherPaymentsAmount = decimal.MinValue;
					TicketCreditCardLine._empty.NumberOfPayments = int.MinValue;
					TicketCreditCardLine._empty.DealCode = int.MinValue;
					TicketCreditCardLine._empty.Currencytype = int.MinValue;
					TicketCreditCardLine._empty.Merchant = int.MinValue;
					TicketCreditCardLine._empty.ApprovalCode = null;
					// Whether this assignment notifies depends on whether DATETIME_NULL has the
					// same ticks as default(DateTime).
					TicketCreditCardLine._empty.ValidDate = RENVATEC.Utilities.MxConstants.DATETIME_NULL;
					TicketCreditCardLine._empty.TransmitMode = int.MinValue;
					TicketCreditCardLine._empty.TransmitDate = RENVATEC.Utilities.MxConstants.DATETIME_NULL;
					TicketCreditCardLine._empty.TransmitTime = RENVATEC.Utilities.MxConstants.DATETIME_NULL;
					TicketCreditCardLine._empty.Reference = int.MinValue;
					TicketCreditCardLine._empty.PMNTID = int.MinValue;
					TicketCreditCardLine._empty.LongCardNumber = null;
					TicketCreditCardLine._empty.SubCardType = null;
					TicketCreditCardLine._empty.TerminalNumber = int.MinValue;
					TicketCreditCardLine._empty.PinPadSerialNumber = null;
					TicketCreditCardLine._empty.ExpirationDate = RENVATEC.Utilities.MxConstants.DATETIME_NULL;
					TicketCreditCardLine._empty.ISOCode = null;
					TicketCreditCardLine._empty.BankResponseCode = null;
					TicketCreditCardLine._empty.VehicleId = null;
					TicketCreditCardLine._empty.DriverId = null;
					TicketCreditCardLine._empty.Odometer = int.MinValue;
					TicketCreditCardLine._empty.UnitId = null;
					TicketCreditCardLine._empty.PointsSaleAmount = decimal.MinValue;
					TicketCreditCardLine._empty.Corporatecardflag = int.MinValue;
					TicketCreditCardLine._empty.CompanyExternalCode = int.MinValue;
					TicketCreditCardLine._empty.CompanyName = null;
					TicketCreditCardLine._empty.TransactionSequence = int.MinValue;
					TicketCreditCardLine._empty.CreditCardEncryptedNumber = null;
					TicketCreditCardLine._empty.CreditType = int.MinValue;
					TicketCreditCardLine._empty.ClubCode = int.MinValue;
					TicketCreditCardLine._empty.EPSTenderkey = null;
					TicketCreditCardLine._empty.EPSBatchID = int.MinValue;
					TicketCreditCardLine._empty.ReferenceExtended = null;
					TicketCreditCardLine._empty.ApprovalEx = null;
					TicketCreditCardLine._empty.ApprovalType = null;
					TicketCreditCardLine._empty.FSAtenderindicator = null;
				}
				return TicketCreditCardLine._empty;
			}
		}

		#endregion Public Properties

		#region Public Methods

		/// <summary>
		/// Method: PropertyInformation
		/// Returns all of the properties available in this object.
		/// </summary>
		/// <returns>An RenvatecPropertyInfoCollection filled with all of the PropertyInfo objects associated with this object.</returns>
		public static RENVATEC.Utilities.PropertyInfoCollection PropertyInformation()
		{
			// A new collection is built on each call, so one caller's changes to it do not reach
			// later calls.
			RENVATEC.Utilities.PropertyInfoCollection propertyInfos = new RENVATEC.Utilities.PropertyInfoCollection();
			// Reflection runs on this exact type, so properties added by a derived class are not
			// listed, and Items and inherited members are never requested.
			Type ourType = typeof(TicketCreditCardLine);
			// GetProperty matches a public property name exactly and case-sensitively and returns
			// null when none matches; asking for "CreditCardNumber" instead of "CreditCardnumber"
			// would add null.
			propertyInfos.Add(ourType.GetProperty("PosID"));
			propertyInfos.Add(ourType.GetProperty("TillNum"));
			propertyInfos.Add(ourType.GetProperty("BillNum"));
			propertyInfos.Add(ourType.GetProperty("PosBatchID"));
			propertyInfos.Add(ourType.GetProperty("SerialNum"));
			propertyInfos.Add(ourType.GetProperty("TenderCode"));
			propertyInfos.Add(ourType.GetProperty("TenderName"));
			propertyInfos.Add(ourType.GetProperty("TenderSubCode"));
			propertyInfos.Add(ourType.GetProperty("TenderSubName"));
			propertyInfos.Add(ourType.GetProperty("TotalAmount"));
			propertyInfos.Add(ourType.GetProperty("CreditCardnumber"));
			propertyInfos.Add(ourType.GetProperty("FirstPaymentAmount"));
			propertyInfos.Add(ourType.GetProperty("OtherPaymentsAmount"));
			propertyInfos.Add(ourType.GetProperty("NumberOfPayments"));
			propertyInfos.Add(ourType.GetProperty("DealCode"));
			propertyInfos.Add(ourType.GetProperty("Currencytype"));
			propertyInfos.Add(ourType.GetProperty("Merchant"));
			propertyInfos.Add(ourType.GetProperty("ApprovalCode"));
			propertyInfos.Add(ourType.GetProperty("ValidDate"));
			propertyInfos.Add(ourType.GetProperty("TransmitMode"));
			propertyInfos.Add(ourType.GetProperty("TransmitDate"));
			propertyInfos.Add(ourType.GetProperty("TransmitTime"));
			propertyInfos.Add(ourType.GetProperty("Reference"));
			propertyInfos.Add(ourType.GetProperty("PMNTID"));
			propertyInfos.Add(ourType.GetProperty("LongCardNumber"));
			propertyInfos.Add(ourType.GetProperty("SubCardType"));
			propertyInfos.Add(ourType.GetProperty("TerminalNumber"));
			propertyInfos.Add(ourType.GetProperty("PinPadSerialNumber"));
			propertyInfos.Add(ourType.GetProperty("ExpirationDate"));
			propertyInfos.Add(ourType.GetProperty("ISOCode"));
			propertyInfos.Add(ourType.GetProperty("BankResponseCode"));
			propertyInfos.Add(ourType.GetProperty("VehicleId"));
			propertyInfos.Add(ourType.GetProperty("DriverId"));
			propertyInfos.Add(ourType.GetProperty("Odometer"));
			propertyInfos.Add(ourType.GetProperty("UnitId"));
			propertyInfos.Add(ourType.GetProperty("PointsSaleAmount"));
			propertyInfos.Add(ourType.GetProperty("Corporatecardflag"));
			propertyInfos.Add(ourType.GetProperty("CompanyExternalCode"));
			propertyInfos.Add(ourType.GetProperty("CompanyName"));
			propertyInfos.Add(ourType.GetProperty("TransactionSequence"));
			propertyInfos.Add(ourType.GetProperty("CreditCardEncryptedNumber"));
			propertyInfos.Add(ourType.GetProperty("CreditType"));
			propertyInfos.Add(ourType.GetProperty("ClubCode"));
			propertyInfos.Add(ourType.GetProperty("EPSTenderkey"));
			propertyInfos.Add(ourType.GetProperty("EPSBatchID"));
			propertyInfos.Add(ourType.GetProperty("ReferenceExtended"));
			propertyInfos.Add(ourType.GetProperty("ApprovalEx"));
			propertyInfos.Add(ourType.GetProperty("ApprovalType"));
			propertyInfos.Add(ourType.GetProperty("FSAtenderindicator"));
			// Holds 49 entries in record-position order, with PosID first and FSAtenderindicator
			// last.
			return propertyInfos;
		}

		/// <summary>
		/// Method: ReaderPropertyInformation
		/// Returns all of the properties available in this object with the propery names being those from the Select statement.  This should be used to verify that the correct fields are being selected.  To do this make sure you are using the DataReaderAccessor.
		/// </summary>
		/// <returns>An RenvatecPropertyInfoCollection filled with all of the PropertyInfo objects associated with this object.  Their names will all be the same as those of the select statement.</returns>
		public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
		{
			// Returns exactly what PropertyInformation returns, so the names here are the property
			// names themselves and a fresh collection is built on each call.
			return TicketCreditCardLine.PropertyInformation();
		}

		#endregion Public Methods
	}
}
