/*
 * Turns one Retalix ticket-header record into a TicketHeader object, and then into SalesMain rows.
 * RecordHandler builds a header from a RetalixRecordInfo. It reads each column at the position
 * given in TicketHeaderIndex, joins the sale date and close time into _transactionDate, and maps
 * the status code onto TicketTypeStatus. It then registers the header in data.TranslatedData with
 * an empty line list, unless an equal key is already there. ToSalesMain later emits two rows
 * chosen by that status and sets the MasterQuantity sign as it does so. The column properties,
 * Items and PropertyInformation expose the same 47 values under matching names, and every setter
 * that changes a value drops the cached Items dictionary.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Collections;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
using Brinofen.POS.Retalix.BusinessObjects;
using RENVATEC.Utilities;
using Brinofen.POS.Retalix;
using Brinofen.Common.Data;
using System.Xml.Serialization;




namespace Brinofen.POS.Retalix.BusinessObjects
{
	/// <summary>
	/// Represents the contents of one TicketHeader line
	/// </summary>
	[Serializable]
	public class TicketHeader : RetalixLineBase, IRetalixHeader
	{
		/// <summary>
		/// Set only by the record constructor, from _statusCode, once that code has been checked
		/// against TicketTypeStatus. The other constructors leave it at the enum's default value.
		/// ToSalesMain switches on it, and no setter exists, so the status chosen at construction
		/// holds for the object's lifetime.
		/// </summary>
		private TicketTypeStatus _typeStatus;

		#region Private Fields

		/// <summary>
		/// These are backing fields for the column properties further down. Hiding them from the
		/// debugger leaves only the properties visible when an instance is inspected. Each field is
		/// filled by one of the three non-default constructors and mirrored into Items under the
		/// property's name.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _posID;

		/// <summary>
		/// Besides its own use, the till number is copied into _transactionID by the record
		/// constructor, so it doubles as the transaction id on every SalesMain row.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _tillNum;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _posBatchID;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _cashierBatchId;

		/// <summary>
		/// Kept as the raw text from the record. The record constructor joins it with _timeClose to
		/// produce _transactionDate, so the two strings together must match
		/// RetalixConfiguration.RetalixDateTimeFormat.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _saleDate;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _timeOpen;

		/// <summary>
		/// The close time, not the open time, is the one combined with the sale date to date the
		/// transaction.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _timeClose;

		/// <summary>
		/// Raw status number. The record constructor rejects any value that TicketTypeStatus does
		/// not define, before mapping it into _typeStatus.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _statusCode;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _statusName;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _subStatusCode;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _subStatusName;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _cashierID;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _cashierName;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _destinationID;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _customerID;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _priceTypeID;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _supervisorID;

		/// <summary>
		/// ToSalesMain places this value in the later decimal slot of most rows, and also uses it
		/// as the amount of the separate "Tax" row for Normal tickets.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Decimal _ticketTaxAmount;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Decimal _ticketTotalAmount;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _customerMagneticCard;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _customerGroupId;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _customerMagneticCardNumber;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _transactionmark;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _itemscount;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _externalReference2;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _linkTillnum;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _externalReference3;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _entryMethod;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _employeeExternalCode;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _postVoidposbatchid;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _payInposbatchid;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _payIntransactionnumber;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _adjustedposbatchid;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _adjustedtransactionnumber;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _promptCount;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _fuelShiftId;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _tillbroadcastnumber;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _linkedtransactionbroadcastnumber;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _globalTransactionID;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _transactionPaymentType;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _storeLDnumber;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _invoiceNum;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _saveAndrecallcount;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _saveAndrecalldaysduration;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _saveAndrecalltimeduration;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _vehicleID;

		/// <summary>
		/// Derived rather than read from a column. The record constructor parses it from _saleDate
		/// and _timeClose; the other constructors take it as given.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _transactionDate;

		#endregion
		
		/// <summary>
		/// Shared instance created on first read of Empty and returned to every later caller.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static TicketHeader _empty;


		

		/// <summary>
		/// Index of each field in reader.
		/// </summary>
		private enum TicketHeaderIndex
		{
			/// <summary>
			/// PosID
			/// </summary>
			PosID = 4,

			/// <summary>
			/// TillNum
			/// </summary>
			TillNum = 5,

			/// <summary>
			/// PosBatchID
			/// </summary>
			PosBatchID = 6,

			/// <summary>
			/// CashierBatchId
			/// </summary>
			CashierBatchId = 7,

			/// <summary>
			/// SaleDate
			/// </summary>
			SaleDate = 8,

			/// <summary>
			/// TimeOpen
			/// </summary>
			TimeOpen = 9,

			/// <summary>
			/// TimeClose
			/// </summary>
			TimeClose = 10,

			/// <summary>
			/// StatusCode
			/// </summary>
			StatusCode = 11,

			/// <summary>
			/// StatusName
			/// </summary>
			StatusName = 12,

			/// <summary>
			/// SubStatusCode
			/// </summary>
			SubStatusCode = 13,

			/// <summary>
			/// SubStatusName
			/// </summary>
			SubStatusName = 14,

			/// <summary>
			/// CashierID
			/// </summary>
			CashierID = 15,

			/// <summary>
			/// CashierName
			/// </summary>
			CashierName = 16,

			/// <summary>
			/// DestinationID
			/// </summary>
			DestinationID = 17,

			/// <summary>
			/// CustomerID
			/// </summary>
			CustomerID = 18,

			/// <summary>
			/// PriceTypeID
			/// </summary>
			PriceTypeID = 19,

			/// <summary>
			/// SupervisorID
			/// </summary>
			SupervisorID = 20,

			/// <summary>
			/// TicketTaxAmount
			/// </summary>
			TicketTaxAmount = 21,

			/// <summary>
			/// TicketTotalAmount
			/// </summary>
			TicketTotalAmount = 22,

			/// <summary>
			/// CustomerMagneticCard
			/// </summary>
			CustomerMagneticCard = 23,

			/// <summary>
			/// CustomerGroupId
			/// </summary>
			CustomerGroupId = 24,

			/// <summary>
			/// CustomerMagneticCardNumber
			/// </summary>
			CustomerMagneticCardNumber = 25,

			/// <summary>
			/// Transactionmark
			/// </summary>
			Transactionmark = 26,

			/// <summary>
			/// Itemscount
			/// </summary>
			Itemscount = 27,

			/// <summary>
			/// ExternalReference2
			/// </summary>
			ExternalReference2 = 28,

			/// <summary>
			/// LinkTillnum
			/// </summary>
			LinkTillnum = 29,

			/// <summary>
			/// ExternalReference3
			/// </summary>
			ExternalReference3 = 30,

			/// <summary>
			/// EntryMethod
			/// </summary>
			EntryMethod = 31,

			/// <summary>
			/// EmployeeExternalCode
			/// </summary>
			EmployeeExternalCode = 32,

			/// <summary>
			/// PostVoidposbatchid
			/// </summary>
			PostVoidposbatchid = 33,

			/// <summary>
			/// PayInposbatchid
			/// </summary>
			PayInposbatchid = 34,

			/// <summary>
			/// PayIntransactionnumber
			/// </summary>
			PayIntransactionnumber = 35,

			/// <summary>
			/// Adjustedposbatchid
			/// </summary>
			Adjustedposbatchid = 36,

			/// <summary>
			/// Adjustedtransactionnumber
			/// </summary>
			Adjustedtransactionnumber = 37,

			/// <summary>
			/// PromptCount
			/// </summary>
			PromptCount = 38,

			/// <summary>
			/// FuelShiftId
			/// </summary>
			FuelShiftId = 39,

			/// <summary>
			/// Tillbroadcastnumber
			/// </summary>
			Tillbroadcastnumber = 40,

			/// <summary>
			/// Linkedtransactionbroadcastnumber
			/// </summary>
			Linkedtransactionbroadcastnumber = 41,

			/// <summary>
			/// GlobalTransactionID
			/// </summary>
			GlobalTransactionID = 42,

			/// <summary>
			/// TransactionPaymentType
			/// </summary>
			TransactionPaymentType = 43,

			/// <summary>
			/// StoreLDnumber
			/// </summary>
			StoreLDnumber = 44,

			/// <summary>
			/// InvoiceNum
			/// </summary>
			InvoiceNum = 45,

			/// <summary>
			/// SaveAndrecallcount
			/// </summary>
			SaveAndrecallcount = 46,

			/// <summary>
			/// SaveAndrecalldaysduration
			/// </summary>
			SaveAndrecalldaysduration = 47,

			/// <summary>
			/// SaveAndrecalltimeduration
			/// </summary>
			SaveAndrecalltimeduration = 48,

			/// <summary>
			/// VehicleID
			/// </summary>
			VehicleID = 49
		}


		/// <summary>
		/// Lazily built cache behind Items; null means it was never built or is stale. Every column
		/// setter that changes a value resets it to null, so the next Items read reflects the
		/// current fields. The constructors write fields directly without touching it, which holds
		/// up only because it starts as null.
		/// </summary>
		private Dictionary<string, Object> _items;

		

		/// <summary>
		/// Gets Type Status
		/// </summary>
		public TicketTypeStatus TypeStatus => _typeStatus;

	    /// <summary>
	    /// Starts at 1.0 and is rewritten only by ToSalesMain. Normal, NoSale, AllVoid and LineVoid
	    /// set 1.0, and PostVoid and Refund set -1.0. Drop, CloseBank and any unlisted status leave
	    /// it unchanged, so MasterQuantity is only settled after ToSalesMain has run.
	    /// </summary>
	    private double _masterQuantity = 1.0;

		/// <summary>
		/// Gets Master Quantity
		/// </summary>
		public double MasterQuantity => _masterQuantity;

		/// <summary>
		/// Record Handler
		/// </summary>
		public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
		{
			// Create the master header.
			var masterHeader = new TicketHeader(record);

			// Make sure the record has not been read.
			if(data.TranslatedData.ContainsKey(masterHeader))
			{
				// The constructor above runs before this check, so a malformed date or an unknown
				// status throws even for a duplicate record. Otherwise an equal key already
				// present means this record is skipped, and false tells the caller nothing was
				// added. The key comparison of TranslatedData decides which headers count as
				// equal.
				return false;
			}

			// Add to collection.
			data.TranslatedData.Add(masterHeader, new List<IRetalixLine>());
			// The header is stored with an empty list of IRetalixLine entries as its value.
			// Returning true reports that this record produced a new entry.
			return true;
		}

		/// <summary>
		/// Constructor off the reader and record info.
		/// </summary>
		public TicketHeader(RetalixRecordInfo record) : base(record)
		{
			// Each column is read at its TicketHeaderIndex position, with the last argument
			// supplying 0, string.Empty or decimal.Zero for the field's type. Strings therefore
			// come out empty here, whereas the dictionary constructor and Empty leave them null.
			record.GetFieldValue((int)TicketHeaderIndex.PosID, out _posID, 0);

			// The till number is read early because it is reused below as _transactionID and in
			// the error message for an unknown status.
			record.GetFieldValue((int)TicketHeaderIndex.TillNum, out _tillNum, 0);

			record.GetFieldValue((int)TicketHeaderIndex.PosBatchID, out _posBatchID, 0);

			record.GetFieldValue((int)TicketHeaderIndex.CashierBatchId, out _cashierBatchId, 0);

			// SaleDate and TimeClose are read as plain text here and parsed together further down,
			// so their exact format matters beyond this assignment.
			record.GetFieldValue((int)TicketHeaderIndex.SaleDate, out _saleDate, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.TimeOpen, out _timeOpen, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.TimeClose, out _timeClose, string.Empty);

			// Read as an integer and validated only after all columns are read, so an unknown code
			// still costs the full read before the throw.
			record.GetFieldValue((int)TicketHeaderIndex.StatusCode, out _statusCode, 0);

			record.GetFieldValue((int)TicketHeaderIndex.StatusName, out _statusName, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.SubStatusCode, out _subStatusCode, 0);

			record.GetFieldValue((int)TicketHeaderIndex.SubStatusName, out _subStatusName, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.CashierID, out _cashierID, 0);

			record.GetFieldValue((int)TicketHeaderIndex.CashierName, out _cashierName, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.DestinationID, out _destinationID, 0);

			record.GetFieldValue((int)TicketHeaderIndex.CustomerID, out _customerID, 0);

			record.GetFieldValue((int)TicketHeaderIndex.PriceTypeID, out _priceTypeID, 0);

			record.GetFieldValue((int)TicketHeaderIndex.SupervisorID, out _supervisorID, 0);

			// Tax and total are decimals taken as they stand; ToSalesMain later copies them into
			// the SalesMain rows without rounding or scaling.
			record.GetFieldValue((int)TicketHeaderIndex.TicketTaxAmount, out _ticketTaxAmount, decimal.Zero);

			record.GetFieldValue((int)TicketHeaderIndex.TicketTotalAmount, out _ticketTotalAmount, decimal.Zero);

			record.GetFieldValue((int)TicketHeaderIndex.CustomerMagneticCard, out _customerMagneticCard, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.CustomerGroupId, out _customerGroupId, 0);

			record.GetFieldValue((int)TicketHeaderIndex.CustomerMagneticCardNumber, out _customerMagneticCardNumber, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.Transactionmark, out _transactionmark, 0);

			record.GetFieldValue((int)TicketHeaderIndex.Itemscount, out _itemscount, 0);

			record.GetFieldValue((int)TicketHeaderIndex.ExternalReference2, out _externalReference2, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.LinkTillnum, out _linkTillnum, 0);

			record.GetFieldValue((int)TicketHeaderIndex.ExternalReference3, out _externalReference3, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.EntryMethod, out _entryMethod, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.EmployeeExternalCode, out _employeeExternalCode, 0);

			record.GetFieldValue((int)TicketHeaderIndex.PostVoidposbatchid, out _postVoidposbatchid, 0);

			record.GetFieldValue((int)TicketHeaderIndex.PayInposbatchid, out _payInposbatchid, 0);

			record.GetFieldValue((int)TicketHeaderIndex.PayIntransactionnumber, out _payIntransactionnumber, 0);

			record.GetFieldValue((int)TicketHeaderIndex.Adjustedposbatchid, out _adjustedposbatchid, 0);

			record.GetFieldValue((int)TicketHeaderIndex.Adjustedtransactionnumber, out _adjustedtransactionnumber, 0);

			record.GetFieldValue((int)TicketHeaderIndex.PromptCount, out _promptCount, 0);

			record.GetFieldValue((int)TicketHeaderIndex.FuelShiftId, out _fuelShiftId, 0);

			record.GetFieldValue((int)TicketHeaderIndex.Tillbroadcastnumber, out _tillbroadcastnumber, 0);

			record.GetFieldValue((int)TicketHeaderIndex.Linkedtransactionbroadcastnumber, out _linkedtransactionbroadcastnumber, 0);

			record.GetFieldValue((int)TicketHeaderIndex.GlobalTransactionID, out _globalTransactionID, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.TransactionPaymentType, out _transactionPaymentType, 0);

			record.GetFieldValue((int)TicketHeaderIndex.StoreLDnumber, out _storeLDnumber, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.InvoiceNum, out _invoiceNum, string.Empty);

			record.GetFieldValue((int)TicketHeaderIndex.SaveAndrecallcount, out _saveAndrecallcount, 0);

			record.GetFieldValue((int)TicketHeaderIndex.SaveAndrecalldaysduration, out _saveAndrecalldaysduration, 0);

			record.GetFieldValue((int)TicketHeaderIndex.SaveAndrecalltimeduration, out _saveAndrecalltimeduration, string.Empty);

			// VehicleID, at position 49, is the last column read. TicketHeaderIndex starts at 4,
			// and this constructor reads no position below that.
			record.GetFieldValue((int)TicketHeaderIndex.VehicleID, out _vehicleID, string.Empty);


			// Parse the date and time
			var ticketTime = _timeClose;
			// The parts are joined with one space as "saleDate timeClose", and the result must
			// match RetalixConfiguration.RetalixDateTimeFormat exactly. ParseExact throws
			// FormatException otherwise, including when both columns defaulted to empty and leave
			// only a lone space. The null provider means the current culture's formatting
			// information applies.
			var ticketDate = _saleDate;

			// Parse combined.
			_transactionDate = DateTime.ParseExact(
				string.Format("{0} {1}", ticketDate, ticketTime),
				RetalixConfiguration.RetalixDateTimeFormat,
				null);

			// Add till number to transaction
			_transactionID = _tillNum;

			// Convert status code to enum
			// Find out what status this is
			if (!Enum.IsDefined(typeof(TicketTypeStatus), _statusCode))
			{
				// Unknown codes stop construction, so RecordHandler never registers a header whose
				// status cannot be mapped. The TransactionID in the message is the till number
				// assigned just above.
				throw new MxException(
					string.Format(
					"Ticket header type of ({0}) is unknown for TransactionID:({1}).",
					_statusCode, _transactionID));
			}

			// Set value.
			_typeStatus = (TicketTypeStatus)_statusCode;
		}


		/// <summary>
		/// Builds the SalesMain rows for this ticket from its status. Each handled status adds an
		/// "H" row, then one second row. That second row's code is "F" for Normal, NoSale, AllVoid,
		/// LineVoid, PostVoid and Refund, and "C" for Drop and CloseBank; its text is the status
		/// name, or "Tax" for Normal. Every row copies the till number, POS id, transaction date,
		/// cashier, card number, status name, transaction id and the record's batch date. Any other
		/// status yields an empty list, and calling the method also changes MasterQuantity.
		/// </summary>
		public SalesMainList ToSalesMain()
		{
			// A new list is created per call, so repeated calls return separate lists holding rows
			// built from the current field values.
			var salesMainList = new SalesMainList();
			switch (_typeStatus)
			{
				// Normal is the only case whose H row carries 1.0 and the ticket total. Tax goes
				// into the H row's later decimal slot and again as the amount of a separate "Tax"
				// row, whose own later slot is zero. Example: total 10.00 and tax 0.80 give H
				// (1.0, 10.00, ..., 0.80) and F "Tax" (1.0, 0.80, ..., 0).
				case TicketTypeStatus.Normal:
					salesMainList.Add(new SalesMain(
						null, "H", _tillNum, string.Empty, null, _posID, _transactionDate,
						1.0, _ticketTotalAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					salesMainList.Add(new SalesMain(
						null, "F", _tillNum, "Tax", null, _posID, _transactionDate,
						1.0, _ticketTaxAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, decimal.Zero,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					// Master quantity is always 1.
					_masterQuantity = 1.0;
					break;

				// NoSale passes zero in both tax slots and as the H row's amount. Its F row still
				// reports the ticket total with 1.0.
				case TicketTypeStatus.NoSale:
					salesMainList.Add(new SalesMain(
						null, "H", _tillNum, string.Empty, null, _posID, _transactionDate,
						0.0, decimal.Zero, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, decimal.Zero,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					salesMainList.Add(new SalesMain(
						null, "F", _tillNum, "NoSale", null, _posID, _transactionDate,
						1.0, _ticketTotalAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, decimal.Zero,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					// Master quantity is always 1.
					_masterQuantity = 1.0;
					break;

				// From here on, each H row carries 0.0 and a zero amount but keeps the tax in its
				// later slot. The second row repeats the total and tax with 1.0. AllVoid and
				// LineVoid keep MasterQuantity at 1.0.
				case TicketTypeStatus.AllVoid:
					salesMainList.Add(new SalesMain(
						null, "H", _tillNum, string.Empty, null, _posID, _transactionDate,
						0.0, decimal.Zero, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					salesMainList.Add(new SalesMain(
						null, "F", _tillNum, "AllVoid", null, _posID, _transactionDate,
						1.0, _ticketTotalAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					// Master quantity is always 1.
					_masterQuantity = 1.0;
					break;

				// LineVoid rows are laid out exactly like AllVoid rows; only the second row's text
				// differs.
				case TicketTypeStatus.LineVoid:
					salesMainList.Add(new SalesMain(
						null, "H", _tillNum, string.Empty, null, _posID, _transactionDate,
						0.0, decimal.Zero, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					salesMainList.Add(new SalesMain(
						null, "F", _tillNum, "LineVoid", null, _posID, _transactionDate,
						1.0, _ticketTotalAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					// Master quantity is always 1.
					_masterQuantity = 1.0;
					break;

				// PostVoid uses the same row layout as AllVoid. Only the text "PostVoid" and the
				// -1.0 written to _masterQuantity differ.
				case TicketTypeStatus.PostVoid:
					salesMainList.Add(new SalesMain(
						null, "H", _tillNum, string.Empty, null, _posID, _transactionDate,
						0.0, decimal.Zero, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					salesMainList.Add(new SalesMain(
						null, "F", _tillNum, "PostVoid", null, _posID, _transactionDate,
						1.0, _ticketTotalAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					// Voided items are reversed.
					_masterQuantity = -1.0;
					break;

				// Same layout as PostVoid, with the text "Refund", and it likewise sets
				// MasterQuantity to -1.0.
				case TicketTypeStatus.Refund:
					salesMainList.Add(new SalesMain(
						null, "H", _tillNum, string.Empty, null, _posID, _transactionDate,
						0.0, decimal.Zero, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					salesMainList.Add(new SalesMain(
						null, "F", _tillNum, "Refund", null, _posID, _transactionDate,
						1.0, _ticketTotalAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					// Refunded items are reversed.
					_masterQuantity = -1.0;
					break;

				// Drop and CloseBank use "C" as the second-row code and never assign
				// _masterQuantity. Since _typeStatus has no setter, MasterQuantity stays 1.0 for
				// these tickets.
				case TicketTypeStatus.Drop:
					salesMainList.Add(new SalesMain(
						null, "H", _tillNum, string.Empty, null, _posID, _transactionDate,
						0.0, decimal.Zero, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					salesMainList.Add(new SalesMain(
						null, "C", _tillNum, "Drop", null, _posID, _transactionDate,
						1.0, _ticketTotalAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					break;

				// CloseBank mirrors Drop, except for the text "CloseBank".
				case TicketTypeStatus.CloseBank:
					salesMainList.Add(new SalesMain(
						null, "H", _tillNum, string.Empty, null, _posID, _transactionDate,
						0.0, decimal.Zero, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					salesMainList.Add(new SalesMain(
						null, "C", _tillNum, "CloseBank", null, _posID, _transactionDate,
						1.0, _ticketTotalAmount, _cashierID, _cashierName, _customerMagneticCardNumber,
						0, 0L, _statusName, 0, 0, 0, _ticketTaxAmount,
						string.Empty, null, string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
					break;
			}
			// A status without a case above falls through the switch, so an empty list is returned
			// and MasterQuantity is left as it was.
			return salesMainList;
		}

		#region Column Properties

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 PosID
		{
			get
			{
				// Getters return the backing field directly; nothing is computed or cached on
				// read.
				return this._posID;
			}
			set
			{
				// A change applies only when the value differs. For strings, null-to-value,
				// value-to-null and unequal values pass, while null-to-null and equal strings do
				// not. For Int32, Decimal and DateTime the value is never null, so the test comes
				// down to Equals. On a change the field is written, OnPropertyChanged reports the
				// name, and _items is cleared.
				if (this._posID == null && value != null || (value != null && !this._posID.Equals(value) || value == null && this._posID != null))
				{
					this._posID = value;
					this.OnPropertyChanged("PosID");
					// The cache is cleared after the notification, so a handler that reads Items
					// during OnPropertyChanged gets a previously built dictionary holding the old
					// value.
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 TillNum
		{
			get
			{
				return this._tillNum;
			}
			set
			{
				// Changing TillNum does not update _transactionID, which the record constructor
				// copied from the till number. Later SalesMain rows would carry the new till
				// number with the old transaction id.
				if (this._tillNum == null && value != null || (value != null && !this._tillNum.Equals(value) || value == null && this._tillNum != null))
				{
					this._tillNum = value;
					this.OnPropertyChanged("TillNum");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 PosBatchID
		{
			get
			{
				return this._posBatchID;
			}
			set
			{
				// Integer equality applies here: assigning the same batch id again is a no-op,
				// raises nothing and keeps the cached Items dictionary.
				if (this._posBatchID == null && value != null || (value != null && !this._posBatchID.Equals(value) || value == null && this._posBatchID != null))
				{
					this._posBatchID = value;
					this.OnPropertyChanged("PosBatchID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 CashierBatchId
		{
			get
			{
				return this._cashierBatchId;
			}
			set
			{
				if (this._cashierBatchId == null && value != null || (value != null && !this._cashierBatchId.Equals(value) || value == null && this._cashierBatchId != null))
				{
					this._cashierBatchId = value;
					this.OnPropertyChanged("CashierBatchId");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String SaleDate
		{
			get
			{
				return this._saleDate;
			}
			set
			{
				// Setting SaleDate does not re-parse _transactionDate. TransactionDate keeps the
				// value built at construction until it is assigned itself.
				if (this._saleDate == null && value != null || (value != null && !this._saleDate.Equals(value) || value == null && this._saleDate != null))
				{
					this._saleDate = value;
					this.OnPropertyChanged("SaleDate");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String TimeOpen
		{
			get
			{
				return this._timeOpen;
			}
			set
			{
				if (this._timeOpen == null && value != null || (value != null && !this._timeOpen.Equals(value) || value == null && this._timeOpen != null))
				{
					this._timeOpen = value;
					this.OnPropertyChanged("TimeOpen");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String TimeClose
		{
			get
			{
				return this._timeClose;
			}
			set
			{
				// As with SaleDate, a new close time leaves the stored TransactionDate as it was
				// parsed.
				if (this._timeClose == null && value != null || (value != null && !this._timeClose.Equals(value) || value == null && this._timeClose != null))
				{
					this._timeClose = value;
					this.OnPropertyChanged("TimeClose");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 StatusCode
		{
			get
			{
				return this._statusCode;
			}
			set
			{
				// A new StatusCode is neither checked against TicketTypeStatus nor mapped.
				// TypeStatus, and so ToSalesMain, keep the status fixed at construction.
				if (this._statusCode == null && value != null || (value != null && !this._statusCode.Equals(value) || value == null && this._statusCode != null))
				{
					this._statusCode = value;
					this.OnPropertyChanged("StatusCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String StatusName
		{
			get
			{
				return this._statusName;
			}
			set
			{
				// StatusName is copied into every SalesMain row, so a change here shows up on the
				// next ToSalesMain call.
				if (this._statusName == null && value != null || (value != null && !this._statusName.Equals(value) || value == null && this._statusName != null))
				{
					this._statusName = value;
					this.OnPropertyChanged("StatusName");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 SubStatusCode
		{
			get
			{
				return this._subStatusCode;
			}
			set
			{
				if (this._subStatusCode == null && value != null || (value != null && !this._subStatusCode.Equals(value) || value == null && this._subStatusCode != null))
				{
					this._subStatusCode = value;
					this.OnPropertyChanged("SubStatusCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String SubStatusName
		{
			get
			{
				return this._subStatusName;
			}
			set
			{
				if (this._subStatusName == null && value != null || (value != null && !this._subStatusName.Equals(value) || value == null && this._subStatusName != null))
				{
					this._subStatusName = value;
					this.OnPropertyChanged("SubStatusName");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 CashierID
		{
			get
			{
				return this._cashierID;
			}
			set
			{
				// ToSalesMain reads the cashier id and name at call time, so changes made before
				// the call reach the rows.
				if (this._cashierID == null && value != null || (value != null && !this._cashierID.Equals(value) || value == null && this._cashierID != null))
				{
					this._cashierID = value;
					this.OnPropertyChanged("CashierID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String CashierName
		{
			get
			{
				return this._cashierName;
			}
			set
			{
				if (this._cashierName == null && value != null || (value != null && !this._cashierName.Equals(value) || value == null && this._cashierName != null))
				{
					this._cashierName = value;
					this.OnPropertyChanged("CashierName");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 DestinationID
		{
			get
			{
				return this._destinationID;
			}
			set
			{
				if (this._destinationID == null && value != null || (value != null && !this._destinationID.Equals(value) || value == null && this._destinationID != null))
				{
					this._destinationID = value;
					this.OnPropertyChanged("DestinationID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 CustomerID
		{
			get
			{
				return this._customerID;
			}
			set
			{
				if (this._customerID == null && value != null || (value != null && !this._customerID.Equals(value) || value == null && this._customerID != null))
				{
					this._customerID = value;
					this.OnPropertyChanged("CustomerID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 PriceTypeID
		{
			get
			{
				return this._priceTypeID;
			}
			set
			{
				if (this._priceTypeID == null && value != null || (value != null && !this._priceTypeID.Equals(value) || value == null && this._priceTypeID != null))
				{
					this._priceTypeID = value;
					this.OnPropertyChanged("PriceTypeID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 SupervisorID
		{
			get
			{
				return this._supervisorID;
			}
			set
			{
				if (this._supervisorID == null && value != null || (value != null && !this._supervisorID.Equals(value) || value == null && this._supervisorID != null))
				{
					this._supervisorID = value;
					this.OnPropertyChanged("SupervisorID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Decimal TicketTaxAmount
		{
			get
			{
				return this._ticketTaxAmount;
			}
			set
			{
				// Decimal Equals compares numeric value regardless of scale. Replacing 0.80 with
				// 0.8 therefore counts as no change and raises no notification.
				if (this._ticketTaxAmount == null && value != null || (value != null && !this._ticketTaxAmount.Equals(value) || value == null && this._ticketTaxAmount != null))
				{
					this._ticketTaxAmount = value;
					this.OnPropertyChanged("TicketTaxAmount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Decimal TicketTotalAmount
		{
			get
			{
				return this._ticketTotalAmount;
			}
			set
			{
				// The total feeds the amount of the second SalesMain row for every handled status,
				// and the H row only for Normal.
				if (this._ticketTotalAmount == null && value != null || (value != null && !this._ticketTotalAmount.Equals(value) || value == null && this._ticketTotalAmount != null))
				{
					this._ticketTotalAmount = value;
					this.OnPropertyChanged("TicketTotalAmount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String CustomerMagneticCard
		{
			get
			{
				return this._customerMagneticCard;
			}
			set
			{
				if (this._customerMagneticCard == null && value != null || (value != null && !this._customerMagneticCard.Equals(value) || value == null && this._customerMagneticCard != null))
				{
					this._customerMagneticCard = value;
					this.OnPropertyChanged("CustomerMagneticCard");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 CustomerGroupId
		{
			get
			{
				return this._customerGroupId;
			}
			set
			{
				if (this._customerGroupId == null && value != null || (value != null && !this._customerGroupId.Equals(value) || value == null && this._customerGroupId != null))
				{
					this._customerGroupId = value;
					this.OnPropertyChanged("CustomerGroupId");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String CustomerMagneticCardNumber
		{
			get
			{
				return this._customerMagneticCardNumber;
			}
			set
			{
				// This number, not CustomerMagneticCard, is the card value ToSalesMain passes into
				// its rows.
				if (this._customerMagneticCardNumber == null && value != null || (value != null && !this._customerMagneticCardNumber.Equals(value) || value == null && this._customerMagneticCardNumber != null))
				{
					this._customerMagneticCardNumber = value;
					this.OnPropertyChanged("CustomerMagneticCardNumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 Transactionmark
		{
			get
			{
				return this._transactionmark;
			}
			set
			{
				if (this._transactionmark == null && value != null || (value != null && !this._transactionmark.Equals(value) || value == null && this._transactionmark != null))
				{
					this._transactionmark = value;
					this.OnPropertyChanged("Transactionmark");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 Itemscount
		{
			get
			{
				return this._itemscount;
			}
			set
			{
				// The setter only touches this field. It does not alter the line list stored
				// against the header in TranslatedData.
				if (this._itemscount == null && value != null || (value != null && !this._itemscount.Equals(value) || value == null && this._itemscount != null))
				{
					this._itemscount = value;
					this.OnPropertyChanged("Itemscount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String ExternalReference2
		{
			get
			{
				return this._externalReference2;
			}
			set
			{
				if (this._externalReference2 == null && value != null || (value != null && !this._externalReference2.Equals(value) || value == null && this._externalReference2 != null))
				{
					this._externalReference2 = value;
					this.OnPropertyChanged("ExternalReference2");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 LinkTillnum
		{
			get
			{
				return this._linkTillnum;
			}
			set
			{
				if (this._linkTillnum == null && value != null || (value != null && !this._linkTillnum.Equals(value) || value == null && this._linkTillnum != null))
				{
					this._linkTillnum = value;
					this.OnPropertyChanged("LinkTillnum");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String ExternalReference3
		{
			get
			{
				return this._externalReference3;
			}
			set
			{
				if (this._externalReference3 == null && value != null || (value != null && !this._externalReference3.Equals(value) || value == null && this._externalReference3 != null))
				{
					this._externalReference3 = value;
					this.OnPropertyChanged("ExternalReference3");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String EntryMethod
		{
			get
			{
				return this._entryMethod;
			}
			set
			{
				if (this._entryMethod == null && value != null || (value != null && !this._entryMethod.Equals(value) || value == null && this._entryMethod != null))
				{
					this._entryMethod = value;
					this.OnPropertyChanged("EntryMethod");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 EmployeeExternalCode
		{
			get
			{
				return this._employeeExternalCode;
			}
			set
			{
				if (this._employeeExternalCode == null && value != null || (value != null && !this._employeeExternalCode.Equals(value) || value == null && this._employeeExternalCode != null))
				{
					this._employeeExternalCode = value;
					this.OnPropertyChanged("EmployeeExternalCode");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 PostVoidposbatchid
		{
			get
			{
				return this._postVoidposbatchid;
			}
			set
			{
				if (this._postVoidposbatchid == null && value != null || (value != null && !this._postVoidposbatchid.Equals(value) || value == null && this._postVoidposbatchid != null))
				{
					this._postVoidposbatchid = value;
					this.OnPropertyChanged("PostVoidposbatchid");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 PayInposbatchid
		{
			get
			{
				return this._payInposbatchid;
			}
			set
			{
				if (this._payInposbatchid == null && value != null || (value != null && !this._payInposbatchid.Equals(value) || value == null && this._payInposbatchid != null))
				{
					this._payInposbatchid = value;
					this.OnPropertyChanged("PayInposbatchid");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 PayIntransactionnumber
		{
			get
			{
				return this._payIntransactionnumber;
			}
			set
			{
				if (this._payIntransactionnumber == null && value != null || (value != null && !this._payIntransactionnumber.Equals(value) || value == null && this._payIntransactionnumber != null))
				{
					this._payIntransactionnumber = value;
					this.OnPropertyChanged("PayIntransactionnumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 Adjustedposbatchid
		{
			get
			{
				return this._adjustedposbatchid;
			}
			set
			{
				if (this._adjustedposbatchid == null && value != null || (value != null && !this._adjustedposbatchid.Equals(value) || value == null && this._adjustedposbatchid != null))
				{
					this._adjustedposbatchid = value;
					this.OnPropertyChanged("Adjustedposbatchid");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 Adjustedtransactionnumber
		{
			get
			{
				return this._adjustedtransactionnumber;
			}
			set
			{
				if (this._adjustedtransactionnumber == null && value != null || (value != null && !this._adjustedtransactionnumber.Equals(value) || value == null && this._adjustedtransactionnumber != null))
				{
					this._adjustedtransactionnumber = value;
					this.OnPropertyChanged("Adjustedtransactionnumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 PromptCount
		{
			get
			{
				return this._promptCount;
			}
			set
			{
				if (this._promptCount == null && value != null || (value != null && !this._promptCount.Equals(value) || value == null && this._promptCount != null))
				{
					this._promptCount = value;
					this.OnPropertyChanged("PromptCount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 FuelShiftId
		{
			get
			{
				return this._fuelShiftId;
			}
			set
			{
				if (this._fuelShiftId == null && value != null || (value != null && !this._fuelShiftId.Equals(value) || value == null && this._fuelShiftId != null))
				{
					this._fuelShiftId = value;
					this.OnPropertyChanged("FuelShiftId");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 Tillbroadcastnumber
		{
			get
			{
				return this._tillbroadcastnumber;
			}
			set
			{
				if (this._tillbroadcastnumber == null && value != null || (value != null && !this._tillbroadcastnumber.Equals(value) || value == null && this._tillbroadcastnumber != null))
				{
					this._tillbroadcastnumber = value;
					this.OnPropertyChanged("Tillbroadcastnumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 Linkedtransactionbroadcastnumber
		{
			get
			{
				return this._linkedtransactionbroadcastnumber;
			}
			set
			{
				if (this._linkedtransactionbroadcastnumber == null && value != null || (value != null && !this._linkedtransactionbroadcastnumber.Equals(value) || value == null && this._linkedtransactionbroadcastnumber != null))
				{
					this._linkedtransactionbroadcastnumber = value;
					this.OnPropertyChanged("Linkedtransactionbroadcastnumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String GlobalTransactionID
		{
			get
			{
				return this._globalTransactionID;
			}
			set
			{
				if (this._globalTransactionID == null && value != null || (value != null && !this._globalTransactionID.Equals(value) || value == null && this._globalTransactionID != null))
				{
					this._globalTransactionID = value;
					this.OnPropertyChanged("GlobalTransactionID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 TransactionPaymentType
		{
			get
			{
				return this._transactionPaymentType;
			}
			set
			{
				if (this._transactionPaymentType == null && value != null || (value != null && !this._transactionPaymentType.Equals(value) || value == null && this._transactionPaymentType != null))
				{
					this._transactionPaymentType = value;
					this.OnPropertyChanged("TransactionPaymentType");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String StoreLDnumber
		{
			get
			{
				return this._storeLDnumber;
			}
			set
			{
				if (this._storeLDnumber == null && value != null || (value != null && !this._storeLDnumber.Equals(value) || value == null && this._storeLDnumber != null))
				{
					this._storeLDnumber = value;
					this.OnPropertyChanged("StoreLDnumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String InvoiceNum
		{
			get
			{
				return this._invoiceNum;
			}
			set
			{
				if (this._invoiceNum == null && value != null || (value != null && !this._invoiceNum.Equals(value) || value == null && this._invoiceNum != null))
				{
					this._invoiceNum = value;
					this.OnPropertyChanged("InvoiceNum");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 SaveAndrecallcount
		{
			get
			{
				return this._saveAndrecallcount;
			}
			set
			{
				if (this._saveAndrecallcount == null && value != null || (value != null && !this._saveAndrecallcount.Equals(value) || value == null && this._saveAndrecallcount != null))
				{
					this._saveAndrecallcount = value;
					this.OnPropertyChanged("SaveAndrecallcount");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual Int32 SaveAndrecalldaysduration
		{
			get
			{
				return this._saveAndrecalldaysduration;
			}
			set
			{
				if (this._saveAndrecalldaysduration == null && value != null || (value != null && !this._saveAndrecalldaysduration.Equals(value) || value == null && this._saveAndrecalldaysduration != null))
				{
					this._saveAndrecalldaysduration = value;
					this.OnPropertyChanged("SaveAndrecalldaysduration");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String SaveAndrecalltimeduration
		{
			get
			{
				return this._saveAndrecalltimeduration;
			}
			set
			{
				if (this._saveAndrecalltimeduration == null && value != null || (value != null && !this._saveAndrecalltimeduration.Equals(value) || value == null && this._saveAndrecalltimeduration != null))
				{
					this._saveAndrecalltimeduration = value;
					this.OnPropertyChanged("SaveAndrecalltimeduration");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual String VehicleID
		{
			get
			{
				return this._vehicleID;
			}
			set
			{
				// String Equals here is ordinal and case-sensitive, so changing "ab" to "AB"
				// counts as a change and clears the cache.
				if (this._vehicleID == null && value != null || (value != null && !this._vehicleID.Equals(value) || value == null && this._vehicleID != null))
				{
					this._vehicleID = value;
					this.OnPropertyChanged("VehicleID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Column Property
		/// </summary>
		public virtual DateTime TransactionDate
		{
			get
			{
				return this._transactionDate;
			}
			set
			{
				// DateTime Equals compares ticks only. Two values at the same instant but with
				// different Kind count as equal and raise no change.
				if (this._transactionDate == null && value != null || (value != null && !this._transactionDate.Equals(value) || value == null && this._transactionDate != null))
				{
					this._transactionDate = value;
					this.OnPropertyChanged("TransactionDate");
					_items = null;
				}
			}
		}

		#endregion

		#region Constructors

		/// <summary>
		/// Default constructor
		/// </summary>
		public TicketHeader()
		{


		}


		/// <summary>
		/// Explicit constructor
		/// </summary>
		public TicketHeader(Int32 posID, Int32 tillNum, Int32 posBatchID, Int32 cashierBatchId, String saleDate, String timeOpen, String timeClose, Int32 statusCode, String statusName, Int32 subStatusCode, String subStatusName, Int32 cashierID, String cashierName, Int32 destinationID, Int32 customerID, Int32 priceTypeID, Int32 supervisorID, Decimal ticketTaxAmount, Decimal ticketTotalAmount, String customerMagneticCard, Int32 customerGroupId, String customerMagneticCardNumber, Int32 transactionmark, Int32 itemscount, String externalReference2, Int32 linkTillnum, String externalReference3, String entryMethod, Int32 employeeExternalCode, Int32 postVoidposbatchid, Int32 payInposbatchid, Int32 payIntransactionnumber, Int32 adjustedposbatchid, Int32 adjustedtransactionnumber, Int32 promptCount, Int32 fuelShiftId, Int32 tillbroadcastnumber, Int32 linkedtransactionbroadcastnumber, String globalTransactionID, Int32 transactionPaymentType, String storeLDnumber, String invoiceNum, Int32 saveAndrecallcount, Int32 saveAndrecalldaysduration, String saveAndrecalltimeduration, String vehicleID, DateTime transactionDate) : this()
		{
			// Copies each argument straight into its field without going through the setters, so
			// no change events fire. Unlike the record constructor, it parses no date, does not
			// check statusCode, and sets neither _transactionID nor _typeStatus. TypeStatus
			// therefore stays at the enum's default.
			this._posID = posID;

			this._tillNum = tillNum;

			this._posBatchID = posBatchID;

			this._cashierBatchId = cashierBatchId;

			this._saleDate = saleDate;

			this._timeOpen = timeOpen;

			this._timeClose = timeClose;

			this._statusCode = statusCode;

			this._statusName = statusName;

			this._subStatusCode = subStatusCode;

			this._subStatusName = subStatusName;

			this._cashierID = cashierID;

			this._cashierName = cashierName;

			this._destinationID = destinationID;

			this._customerID = customerID;

			this._priceTypeID = priceTypeID;

			this._supervisorID = supervisorID;

			this._ticketTaxAmount = ticketTaxAmount;

			this._ticketTotalAmount = ticketTotalAmount;

			this._customerMagneticCard = customerMagneticCard;

			this._customerGroupId = customerGroupId;

			this._customerMagneticCardNumber = customerMagneticCardNumber;

			this._transactionmark = transactionmark;

			this._itemscount = itemscount;

			this._externalReference2 = externalReference2;

			this._linkTillnum = linkTillnum;

			this._externalReference3 = externalReference3;

			this._entryMethod = entryMethod;

			this._employeeExternalCode = employeeExternalCode;

			this._postVoidposbatchid = postVoidposbatchid;

			this._payInposbatchid = payInposbatchid;

			this._payIntransactionnumber = payIntransactionnumber;

			this._adjustedposbatchid = adjustedposbatchid;

			this._adjustedtransactionnumber = adjustedtransactionnumber;

			this._promptCount = promptCount;

			this._fuelShiftId = fuelShiftId;

			this._tillbroadcastnumber = tillbroadcastnumber;

			this._linkedtransactionbroadcastnumber = linkedtransactionbroadcastnumber;

			this._globalTransactionID = globalTransactionID;

			this._transactionPaymentType = transactionPaymentType;

			this._storeLDnumber = storeLDnumber;

			this._invoiceNum = invoiceNum;

			this._saveAndrecallcount = saveAndrecallcount;

			this._saveAndrecalldaysduration = saveAndrecalldaysduration;

			this._saveAndrecalltimeduration = saveAndrecalltimeduration;

			this._vehicleID = vehicleID;

			// transactionDate is stored as given and is not checked against saleDate and
			// timeClose.
			this._transactionDate = transactionDate;

		}

		/// <summary>
		/// From dictionary constructor
		/// </summary>
		public TicketHeader(IDictionary dictionary) : this()
		{
			// Each field is looked up under the same key name Items uses, with default(T), that is
			// 0 or null, as the last argument. The two name lists stay in step only while both are
			// edited together.
			this._posID = DataHelper.TryGetValueFromDictionary(dictionary, "PosID", default(Int32));

			this._tillNum = DataHelper.TryGetValueFromDictionary(dictionary, "TillNum", default(Int32));

			this._posBatchID = DataHelper.TryGetValueFromDictionary(dictionary, "PosBatchID", default(Int32));

			this._cashierBatchId = DataHelper.TryGetValueFromDictionary(dictionary, "CashierBatchId", default(Int32));

			this._saleDate = DataHelper.TryGetValueFromDictionary(dictionary, "SaleDate", default(String));

			this._timeOpen = DataHelper.TryGetValueFromDictionary(dictionary, "TimeOpen", default(String));

			this._timeClose = DataHelper.TryGetValueFromDictionary(dictionary, "TimeClose", default(String));

			this._statusCode = DataHelper.TryGetValueFromDictionary(dictionary, "StatusCode", default(Int32));

			this._statusName = DataHelper.TryGetValueFromDictionary(dictionary, "StatusName", default(String));

			this._subStatusCode = DataHelper.TryGetValueFromDictionary(dictionary, "SubStatusCode", default(Int32));

			this._subStatusName = DataHelper.TryGetValueFromDictionary(dictionary, "SubStatusName", default(String));

			this._cashierID = DataHelper.TryGetValueFromDictionary(dictionary, "CashierID", default(Int32));

			this._cashierName = DataHelper.TryGetValueFromDictionary(dictionary, "CashierName", default(String));

			this._destinationID = DataHelper.TryGetValueFromDictionary(dictionary, "DestinationID", default(Int32));

			this._customerID = DataHelper.TryGetValueFromDictionary(dictionary, "CustomerID", default(Int32));

			this._priceTypeID = DataHelper.TryGetValueFromDictionary(dictionary, "PriceTypeID", default(Int32));

			this._supervisorID = DataHelper.TryGetValueFromDictionary(dictionary, "SupervisorID", default(Int32));

			this._ticketTaxAmount = DataHelper.TryGetValueFromDictionary(dictionary, "TicketTaxAmount", default(Decimal));

			this._ticketTotalAmount = DataHelper.TryGetValueFromDictionary(dictionary, "TicketTotalAmount", default(Decimal));

			this._customerMagneticCard = DataHelper.TryGetValueFromDictionary(dictionary, "CustomerMagneticCard", default(String));

			this._customerGroupId = DataHelper.TryGetValueFromDictionary(dictionary, "CustomerGroupId", default(Int32));

			this._customerMagneticCardNumber = DataHelper.TryGetValueFromDictionary(dictionary, "CustomerMagneticCardNumber", default(String));

			this._transactionmark = DataHelper.TryGetValueFromDictionary(dictionary, "Transactionmark", default(Int32));

			this._itemscount = DataHelper.TryGetValueFromDictionary(dictionary, "Itemscount", default(Int32));

			this._externalReference2 = DataHelper.TryGetValueFromDictionary(dictionary, "ExternalReference2", default(String));

			this._linkTillnum = DataHelper.TryGetValueFromDictionary(dictionary, "LinkTillnum", default(Int32));

			this._externalReference3 = DataHelper.TryGetValueFromDictionary(dictionary, "ExternalReference3", default(String));

			this._entryMethod = DataHelper.TryGetValueFromDictionary(dictionary, "EntryMethod", default(String));

			this._employeeExternalCode = DataHelper.TryGetValueFromDictionary(dictionary, "EmployeeExternalCode", default(Int32));

			this._postVoidposbatchid = DataHelper.TryGetValueFromDictionary(dictionary, "PostVoidposbatchid", default(Int32));

			this._payInposbatchid = DataHelper.TryGetValueFromDictionary(dictionary, "PayInposbatchid", default(Int32));

			this._payIntransactionnumber = DataHelper.TryGetValueFromDictionary(dictionary, "PayIntransactionnumber", default(Int32));

			this._adjustedposbatchid = DataHelper.TryGetValueFromDictionary(dictionary, "Adjustedposbatchid", default(Int32));

			this._adjustedtransactionnumber = DataHelper.TryGetValueFromDictionary(dictionary, "Adjustedtransactionnumber", default(Int32));

			this._promptCount = DataHelper.TryGetValueFromDictionary(dictionary, "PromptCount", default(Int32));

			this._fuelShiftId = DataHelper.TryGetValueFromDictionary(dictionary, "FuelShiftId", default(Int32));

			this._tillbroadcastnumber = DataHelper.TryGetValueFromDictionary(dictionary, "Tillbroadcastnumber", default(Int32));

			this._linkedtransactionbroadcastnumber = DataHelper.TryGetValueFromDictionary(dictionary, "Linkedtransactionbroadcastnumber", default(Int32));

			this._globalTransactionID = DataHelper.TryGetValueFromDictionary(dictionary, "GlobalTransactionID", default(String));

			this._transactionPaymentType = DataHelper.TryGetValueFromDictionary(dictionary, "TransactionPaymentType", default(Int32));

			this._storeLDnumber = DataHelper.TryGetValueFromDictionary(dictionary, "StoreLDnumber", default(String));

			this._invoiceNum = DataHelper.TryGetValueFromDictionary(dictionary, "InvoiceNum", default(String));

			this._saveAndrecallcount = DataHelper.TryGetValueFromDictionary(dictionary, "SaveAndrecallcount", default(Int32));

			this._saveAndrecalldaysduration = DataHelper.TryGetValueFromDictionary(dictionary, "SaveAndrecalldaysduration", default(Int32));

			this._saveAndrecalltimeduration = DataHelper.TryGetValueFromDictionary(dictionary, "SaveAndrecalltimeduration", default(String));

			this._vehicleID = DataHelper.TryGetValueFromDictionary(dictionary, "VehicleID", default(String));

			// TransactionDate is given MxConstants.DATETIME_NULL as its last argument rather than
			// default(DateTime), matching Empty. As with the explicit constructor, _typeStatus and
			// _transactionID are left unset.
			this._transactionDate = DataHelper.TryGetValueFromDictionary(dictionary, "TransactionDate", MxConstants.DATETIME_NULL);

		}
		#endregion

		#region Custom Properties

		/// <summary>
		/// Items in the header as a dictionary
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built on the first read after construction or after any setter has cleared it.
				// Each rebuild captures the field values of that moment.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					// Each value is boxed under its property name. Dictionary.Add throws on a
					// repeated key, so every name here must stay unique. The 47 names match those
					// listed by PropertyInformation.
					_items.Add("PosID", this._posID);
					_items.Add("TillNum", this._tillNum);
					_items.Add("PosBatchID", this._posBatchID);
					_items.Add("CashierBatchId", this._cashierBatchId);
					_items.Add("SaleDate", this._saleDate);
					_items.Add("TimeOpen", this._timeOpen);
					_items.Add("TimeClose", this._timeClose);
					_items.Add("StatusCode", this._statusCode);
					_items.Add("StatusName", this._statusName);
					_items.Add("SubStatusCode", this._subStatusCode);
					_items.Add("SubStatusName", this._subStatusName);
					_items.Add("CashierID", this._cashierID);
					_items.Add("CashierName", this._cashierName);
					_items.Add("DestinationID", this._destinationID);
					_items.Add("CustomerID", this._customerID);
					_items.Add("PriceTypeID", this._priceTypeID);
					_items.Add("SupervisorID", this._supervisorID);
					_items.Add("TicketTaxAmount", this._ticketTaxAmount);
					_items.Add("TicketTotalAmount", this._ticketTotalAmount);
					_items.Add("CustomerMagneticCard", this._customerMagneticCard);
					_items.Add("CustomerGroupId", this._customerGroupId);
					_items.Add("CustomerMagneticCardNumber", this._customerMagneticCardNumber);
					_items.Add("Transactionmark", this._transactionmark);
					_items.Add("Itemscount", this._itemscount);
					_items.Add("ExternalReference2", this._externalReference2);
					_items.Add("LinkTillnum", this._linkTillnum);
					_items.Add("ExternalReference3", this._externalReference3);
					_items.Add("EntryMethod", this._entryMethod);
					_items.Add("EmployeeExternalCode", this._employeeExternalCode);
					_items.Add("PostVoidposbatchid", this._postVoidposbatchid);
					_items.Add("PayInposbatchid", this._payInposbatchid);
					_items.Add("PayIntransactionnumber", this._payIntransactionnumber);
					_items.Add("Adjustedposbatchid", this._adjustedposbatchid);
					_items.Add("Adjustedtransactionnumber", this._adjustedtransactionnumber);
					_items.Add("PromptCount", this._promptCount);
					_items.Add("FuelShiftId", this._fuelShiftId);
					_items.Add("Tillbroadcastnumber", this._tillbroadcastnumber);
					_items.Add("Linkedtransactionbroadcastnumber", this._linkedtransactionbroadcastnumber);
					_items.Add("GlobalTransactionID", this._globalTransactionID);
					_items.Add("TransactionPaymentType", this._transactionPaymentType);
					_items.Add("StoreLDnumber", this._storeLDnumber);
					_items.Add("InvoiceNum", this._invoiceNum);
					_items.Add("SaveAndrecallcount", this._saveAndrecallcount);
					_items.Add("SaveAndrecalldaysduration", this._saveAndrecalldaysduration);
					_items.Add("SaveAndrecalltimeduration", this._saveAndrecalltimeduration);
					_items.Add("VehicleID", this._vehicleID);
					// TransactionDate is the only derived value included; TypeStatus and
					// MasterQuantity are not part of Items.
					_items.Add("TransactionDate", this._transactionDate);
				}
				// The same dictionary instance is returned each time. A caller that modifies it
				// changes what later readers see, until a setter clears the cache.
				return _items;
			}
		}

		/// <summary>
		/// Empty Property
		/// </summary>
		public static TicketHeader Empty
		{
			get
			{
				// Was class instantiated?
				if (_empty == null)
				{
					// Fill
					_empty = new TicketHeader();
					// These assignments go through the setters, but most match the defaults of a
					// freshly constructed object (0, 0.0M or null) and change nothing. Only
					// TransactionDate can differ and raise a change. The instance keeps the
					// default TypeStatus and a MasterQuantity of 1.0.
					_empty.PosID = 0;
					_empty.TillNum = 0;
					_empty.PosBatchID = 0;
					_empty.CashierBatchId = 0;
					_empty.SaleDate = null;
					_empty.TimeOpen = null;
					_empty.TimeClose = null;
					_empty.StatusCode = 0;
					_empty.StatusName = null;
					_empty.SubStatusCode = 0;
					_empty.SubStatusName = null;
					_empty.CashierID = 0;
					_empty.CashierName = null;
					_empty.DestinationID = 0;
					_empty.CustomerID = 0;
					_empty.PriceTypeID = 0;
					_empty.SupervisorID = 0;
					_empty.TicketTaxAmount = 0.0M;
					_empty.TicketTotalAmount = 0.0M;
					_empty.CustomerMagneticCard = null;
					_empty.CustomerGroupId = 0;
					_empty.CustomerMagneticCardNumber = null;
					_empty.Transactionmark = 0;
					_empty.Itemscount = 0;
					_empty.ExternalReference2 = null;
					_empty.LinkTillnum = 0;
					_empty.ExternalReference3 = null;
					_empty.EntryMethod = null;
					_empty.EmployeeExternalCode = 0;
					_empty.PostVoidposbatchid = 0;
					_empty.PayInposbatchid = 0;
					_empty.PayIntransactionnumber = 0;
					_empty.Adjustedposbatchid = 0;
					_empty.Adjustedtransactionnumber = 0;
					_empty.PromptCount = 0;
					_empty.FuelShiftId = 0;
					_empty.Tillbroadcastnumber = 0;
					_empty.Linkedtransactionbroadcastnumber = 0;
					_empty.GlobalTransactionID = null;
					_empty.TransactionPaymentType = 0;
					_empty.StoreLDnumber = null;
					_empty.InvoiceNum = null;
					_empty.SaveAndrecallcount = 0;
					_empty.SaveAndrecalldaysduration = 0;
					_empty.SaveAndrecalltimeduration = null;
					_empty.VehicleID = null;
					// MxConstants.DATETIME_NULL is also the value the dictionary constructor uses
					// when TransactionDate is absent.
					_empty.TransactionDate = MxConstants.DATETIME_NULL;
				}
				// One instance is shared by every caller, so setting a property on Empty changes
				// it for all later readers.
				return _empty;
			}
		}

		#endregion


		/// <summary>
		/// PropertyInformation
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			// A new collection is built on each call by looking up public properties by name.
			// Type.GetProperty returns null when no public property has the given name, so a name
			// here that no longer matches adds null instead of failing.
			PropertyInfoCollection properties = new PropertyInfoCollection();
			Type type = typeof(TicketHeader);

			// The order follows the column order of TicketHeaderIndex, with TransactionDate
			// appended last.
			properties.Add(type.GetProperty("PosID"));

			properties.Add(type.GetProperty("TillNum"));

			properties.Add(type.GetProperty("PosBatchID"));

			properties.Add(type.GetProperty("CashierBatchId"));

			properties.Add(type.GetProperty("SaleDate"));

			properties.Add(type.GetProperty("TimeOpen"));

			properties.Add(type.GetProperty("TimeClose"));

			properties.Add(type.GetProperty("StatusCode"));

			properties.Add(type.GetProperty("StatusName"));

			properties.Add(type.GetProperty("SubStatusCode"));

			properties.Add(type.GetProperty("SubStatusName"));

			properties.Add(type.GetProperty("CashierID"));

			properties.Add(type.GetProperty("CashierName"));

			properties.Add(type.GetProperty("DestinationID"));

			properties.Add(type.GetProperty("CustomerID"));

			properties.Add(type.GetProperty("PriceTypeID"));

			properties.Add(type.GetProperty("SupervisorID"));

			properties.Add(type.GetProperty("TicketTaxAmount"));

			properties.Add(type.GetProperty("TicketTotalAmount"));

			properties.Add(type.GetProperty("CustomerMagneticCard"));

			properties.Add(type.GetProperty("CustomerGroupId"));

			properties.Add(type.GetProperty("CustomerMagneticCardNumber"));

			properties.Add(type.GetProperty("Transactionmark"));

			properties.Add(type.GetProperty("Itemscount"));

			properties.Add(type.GetProperty("ExternalReference2"));

			properties.Add(type.GetProperty("LinkTillnum"));

			properties.Add(type.GetProperty("ExternalReference3"));

			properties.Add(type.GetProperty("EntryMethod"));

			properties.Add(type.GetProperty("EmployeeExternalCode"));

			properties.Add(type.GetProperty("PostVoidposbatchid"));

			properties.Add(type.GetProperty("PayInposbatchid"));

			properties.Add(type.GetProperty("PayIntransactionnumber"));

			properties.Add(type.GetProperty("Adjustedposbatchid"));

			properties.Add(type.GetProperty("Adjustedtransactionnumber"));

			properties.Add(type.GetProperty("PromptCount"));

			properties.Add(type.GetProperty("FuelShiftId"));

			properties.Add(type.GetProperty("Tillbroadcastnumber"));

			properties.Add(type.GetProperty("Linkedtransactionbroadcastnumber"));

			properties.Add(type.GetProperty("GlobalTransactionID"));

			properties.Add(type.GetProperty("TransactionPaymentType"));

			properties.Add(type.GetProperty("StoreLDnumber"));

			properties.Add(type.GetProperty("InvoiceNum"));

			properties.Add(type.GetProperty("SaveAndrecallcount"));

			properties.Add(type.GetProperty("SaveAndrecalldaysduration"));

			properties.Add(type.GetProperty("SaveAndrecalltimeduration"));

			properties.Add(type.GetProperty("VehicleID"));

			properties.Add(type.GetProperty("TransactionDate"));


			// Holds 47 entries: the 46 record columns plus TransactionDate. TypeStatus,
			// MasterQuantity and Items are not listed.
			return properties;
		}

		/// <summary>
		/// ReaderPropertyInformation
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// Returns the same list PropertyInformation builds, so the reader list and the general
			// property list hold the same entries. Each call still creates a separate collection.
			return PropertyInformation();
		}


	}
}
