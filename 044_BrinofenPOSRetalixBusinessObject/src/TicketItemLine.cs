/*
 * Turns one item line of a Retalix ticket record into a typed object and feeds it into sales
 * reporting. The static RecordHandler builds an instance from a RetalixRecordInfo by reading 81
 * positional fields at the indices in TicketItemLineIndex, then stores it under a matching key
 * already present in RetalixData.TranslatedData. ToSalesMain then reduces the line to a single
 * SalesMain entry, with a different type, description and amount for voided tickets. Every
 * property setter clears a lazily built name-to-value dictionary exposed through Items. Two more
 * constructors rebuild an instance from explicit values or from a dictionary keyed by the same
 * property names, and Empty and PropertyInformation provide a shared blank instance and reflection
 * metadata in the same field order.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Diagnostics;

using RENVATEC.Utilities;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
using Brinofen.Common.Data;
using System.Collections;


namespace Brinofen.POS.Retalix.BusinessObjects
{
/// <summary>
/// The Serializable attribute lets runtime formatters write every field, the _items cache included;
/// only XmlSerializer is kept away from Items, by the XmlIgnore attribute on that property.
/// </summary>
[Serializable()]
  public class TicketItemLine : RetalixLineBase
	{
        
        /// <summary>
        /// Maps each stored value to the field position handed to GetFieldValue. Positions run
        /// without gaps from 4 to 84, one per backing field, and the record constructor reads them
        /// in this order; positions below 4 are not read by this class. Adding a value means adding
        /// a member here, a backing field, a GetFieldValue call, a property, an Items entry, a
        /// dictionary-constructor line and a PropertyInformation entry, because all of them are
        /// kept in the same order by hand.
        /// </summary>
        private enum TicketItemLineIndex
        {
/// <summary>
/// First position this class reads. Every member carries an explicit number, so inserting or
/// reordering members does not renumber the others.
/// </summary>
PosID = 4,
/// <summary>
/// Besides filling TillNum, this value is copied into the base class's _transactionID at the end of
/// the record constructor.
/// </summary>
TillNum = 5,
PosBatchID = 6,
SerialNum = 7,
StatusCode = 8,
StatusName = 9,
SubStatusCode = 10,
SubStatusName = 11,
SupervisorID = 12,
/// <summary>
/// Used by ToSalesMain as the pump number argument whenever PumpID is zero or negative.
/// </summary>
PLUID = 13,
/// <summary>
/// The only one of the three barcode positions (Barcode, ItemBarcodeEx, FullBarcode) that
/// ToSalesMain passes on.
/// </summary>
Barcode = 14,
ItemCode = 15,
/// <summary>
/// Becomes the description-extra argument of the SalesMain entry.
/// </summary>
ItemName = 16,
/// <summary>
/// Unit price that ToSalesMain multiplies by quantity and MasterQuantity for voided tickets.
/// </summary>
ItemActualPrice = 17,
/// <summary>
/// Read into a double, unlike the decimal money positions, and cast to decimal only inside
/// ToSalesMain's void calculation.
/// </summary>
ItemQty = 18,
/// <summary>
/// Added to ItemTaxAmount to form ToSalesMain's amount for tickets that are not voided.
/// </summary>
ItemTotalAmount = 19,
ItemWeight = 20,
ItemDiscount = 21,
/// <summary>
/// Included in the non-void amount and also passed separately to SalesMain as the tax argument in
/// every case.
/// </summary>
ItemTaxAmount = 22,
ItemAdjustedAmount = 23,
PromoID = 24,
ShiftControlID = 25,
/// <summary>
/// Sent to SalesMain as the pump number in preference to PLUID whenever it is greater than zero.
/// </summary>
PumpID = 26,
Grade = 27,
Modifier = 28,
PriceOverride = 29,
FamilyId = 30,
Addon = 31,
TaxGrp1 = 32,
SerialPrompt = 33,
ItemCategory = 34,
ActualCost = 35,
OlaProductCode = 36,
/// <summary>
/// Read as a double, the only price position here not held as decimal.
/// </summary>
ItemStdPrice = 37,
Pricetypecode = 38,
/// <summary>
/// Sent to SalesMain as text produced by ToString, so 0 becomes "0", not null.
/// </summary>
PaymentTypeId = 39,
DiscountCode = 40,
/// <summary>
/// Falls back to 0 when read from a record, but to int.MinValue in the dictionary constructor and
/// in Empty.
/// </summary>
AgeVerify = 41,
ItemOwner = 42,
ItemAttributes = 43,
/// <summary>
/// Date positions fall back to DateTime.MinValue when read from a record but to
/// MxConstants.DATETIME_NULL in the dictionary constructor and Empty, so an absent date need not
/// look the same on both paths.
/// </summary>
SellByDateTime = 44,
ExpirationDateTime = 45,
BatchLotNumber = 46,
CountryOfOriginal = 47,
ItemBarcodeEx = 48,
ItemCodeEx = 49,
SerialPromptEx = 50,
SubManufactureId = 51,
LineDiscountAmount = 52,
FullBarcode = 53,
PumpServerReference = 54,
IsItemInFuelDepartment = 55,
Itemtype = 56,
PumpMode = 57,
SalesPersonId = 58,
AverageCostTillItem = 59,
AverageCostItem = 60,
PromoDiscount = 61,
PromoexternalID = 62,
AverageCostItemPrice = 63,
TotalSavings = 64,
EntryMethodDiscount = 65,
EntryMethodTillItem = 66,
ItemHQPrice = 67,
PriceDifference = 68,
SVCFunction = 69,
AccountNum = 70,
AccountNumOld = 71,
TransApprovalNum = 72,
ReferenceNum = 73,
OlaSessionId = 74,
ItemDiscountPerUnitofMeasure = 75,
FuelFlowStarted = 76,
FuelFlowEnded = 77,
PriceOverrideReasoncode = 78,
ComboID = 79,
ComboDiscount = 80,
ComboexternalID = 81,
AccountCompanyName = 82,
POSSequence = 83,
/// <summary>
/// Last position; the backing fields, Items entries and PropertyInformation list all end with the
/// same value.
/// </summary>
TotalAmountWithoutLoyalty = 84
        }
        
        /// <summary>
        /// Builds a line from one record and, when TranslatedData already holds an equal key, adds
        /// the line to that key's collection and returns true; otherwise returns false and the new
        /// line is dropped. The line itself is the lookup key, so matching rests on the equality
        /// and hashing inherited from RetalixLineBase, which this class does not override.
        /// </summary>
        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
		{
            // The object is built before the check, even when it is then discarded, because it has
            // to exist to serve as the lookup key.
            TicketItemLine item = new TicketItemLine(record);

            // This method never creates keys: only entries that other code added to TranslatedData
            // beforehand can match, and the stored key stays that earlier object while this line
            // merely joins its value.
            if (data.TranslatedData.ContainsKey(item))
            {
                // The indexer returns the value already stored under the equal key, so that
                // collection must exist before any record reaches this point; nothing here creates
                // it.
                data.TranslatedData[item].Add(item);
                // True reports that the line was stored under an existing key.
                return true;
            }
            // False leaves data untouched; the caller decides what to do with a record that
            // matched no key.
            return false;
		}
        
        
        /// <summary>
        /// Fills every field from the record by position, passing a typed fallback with each read:
        /// 0 for integers, string.Empty for text, decimal.Zero for money, 0.0 for doubles and
        /// DateTime.MinValue for dates. The base constructor runs first with the same record.
        /// Fields are written directly, so no property-change event fires and _items stays unbuilt
        /// until Items is first read.
        /// </summary>
        public TicketItemLine(RetalixRecordInfo record) : base(record)
        {
            // Each call pairs an enum position with the out field of the matching type; the
            // field's declared type and the fallback must agree, so changing a field's type means
            // changing its fallback literal here too.
            record.GetFieldValue((int)TicketItemLineIndex.PosID, out _posID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.TillNum, out _tillNum, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PosBatchID, out _posBatchID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SerialNum, out _serialNum, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.StatusCode, out _statusCode, 0);
                    
            // Text fields fall back to string.Empty on this path, whereas the dictionary
            // constructor and Empty use null, so code reading StatusName and the other strings has
            // to cope with both.
            record.GetFieldValue((int)TicketItemLineIndex.StatusName, out _statusName, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SubStatusCode, out _subStatusCode, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SubStatusName, out _subStatusName, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SupervisorID, out _supervisorID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PLUID, out _pLUID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.Barcode, out _barcode, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemCode, out _itemCode, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemName, out _itemName, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemActualPrice, out _itemActualPrice, decimal.Zero);
                    
            // Quantity lands in a double field; ToSalesMain multiplies it by the header's
            // MasterQuantity both for the quantity it reports and for the void amount.
            record.GetFieldValue((int)TicketItemLineIndex.ItemQty, out _itemQty, 0.0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemTotalAmount, out _itemTotalAmount, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemWeight, out _itemWeight, 0.0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemDiscount, out _itemDiscount, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemTaxAmount, out _itemTaxAmount, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemAdjustedAmount, out _itemAdjustedAmount, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PromoID, out _promoID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ShiftControlID, out _shiftControlID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PumpID, out _pumpID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.Grade, out _grade, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.Modifier, out _modifier, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PriceOverride, out _priceOverride, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.FamilyId, out _familyId, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.Addon, out _addon, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.TaxGrp1, out _taxGrp1, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SerialPrompt, out _serialPrompt, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemCategory, out _itemCategory, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ActualCost, out _actualCost, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.OlaProductCode, out _olaProductCode, string.Empty);
                    
            // Uses a 0.0 double fallback because _itemStdPrice is a double, unlike the decimal
            // ItemActualPrice and ItemHQPrice.
            record.GetFieldValue((int)TicketItemLineIndex.ItemStdPrice, out _itemStdPrice, 0.0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.Pricetypecode, out _pricetypecode, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PaymentTypeId, out _paymentTypeId, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.DiscountCode, out _discountCode, 0);
                    
            // AgeVerify falls back to 0 here; the dictionary constructor uses int.MinValue for the
            // same field.
            record.GetFieldValue((int)TicketItemLineIndex.AgeVerify, out _ageVerify, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemOwner, out _itemOwner, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemAttributes, out _itemAttributes, 0);
                    
            // DateTime.MinValue is the date fallback on this path only; the other construction
            // paths use MxConstants.DATETIME_NULL.
            record.GetFieldValue((int)TicketItemLineIndex.SellByDateTime, out _sellByDateTime, DateTime.MinValue);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ExpirationDateTime, out _expirationDateTime, DateTime.MinValue);
                    
            record.GetFieldValue((int)TicketItemLineIndex.BatchLotNumber, out _batchLotNumber, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.CountryOfOriginal, out _countryOfOriginal, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemBarcodeEx, out _itemBarcodeEx, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemCodeEx, out _itemCodeEx, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SerialPromptEx, out _serialPromptEx, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SubManufactureId, out _subManufactureId, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.LineDiscountAmount, out _lineDiscountAmount, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.FullBarcode, out _fullBarcode, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PumpServerReference, out _pumpServerReference, 0);
                    
            // IsItemInFuelDepartment, Itemtype and PumpMode are kept as raw text, not parsed into
            // flags or codes.
            record.GetFieldValue((int)TicketItemLineIndex.IsItemInFuelDepartment, out _isItemInFuelDepartment, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.Itemtype, out _itemtype, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PumpMode, out _pumpMode, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SalesPersonId, out _salesPersonId, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.AverageCostTillItem, out _averageCostTillItem, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.AverageCostItem, out _averageCostItem, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PromoDiscount, out _promoDiscount, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PromoexternalID, out _promoexternalID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.AverageCostItemPrice, out _averageCostItemPrice, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.TotalSavings, out _totalSavings, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.EntryMethodDiscount, out _entryMethodDiscount, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.EntryMethodTillItem, out _entryMethodTillItem, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemHQPrice, out _itemHQPrice, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PriceDifference, out _priceDifference, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.SVCFunction, out _sVCFunction, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.AccountNum, out _accountNum, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.AccountNumOld, out _accountNumOld, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.TransApprovalNum, out _transApprovalNum, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ReferenceNum, out _referenceNum, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.OlaSessionId, out _olaSessionId, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ItemDiscountPerUnitofMeasure, out _itemDiscountPerUnitofMeasure, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.FuelFlowStarted, out _fuelFlowStarted, DateTime.MinValue);
                    
            record.GetFieldValue((int)TicketItemLineIndex.FuelFlowEnded, out _fuelFlowEnded, DateTime.MinValue);
                    
            record.GetFieldValue((int)TicketItemLineIndex.PriceOverrideReasoncode, out _priceOverrideReasoncode, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ComboID, out _comboID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ComboDiscount, out _comboDiscount, decimal.Zero);
                    
            record.GetFieldValue((int)TicketItemLineIndex.ComboexternalID, out _comboexternalID, 0);
                    
            record.GetFieldValue((int)TicketItemLineIndex.AccountCompanyName, out _accountCompanyName, string.Empty);
                    
            record.GetFieldValue((int)TicketItemLineIndex.POSSequence, out _pOSSequence, 0);
                    
            // Last positional read; TillNum on the next line reads a field that was already set
            // earlier in this constructor.
            record.GetFieldValue((int)TicketItemLineIndex.TotalAmountWithoutLoyalty, out _totalAmountWithoutLoyalty, decimal.Zero);
            // Copies the till number into the base class's _transactionID after all reads, so the
            // getter returns the value just taken from the record; placed before the TillNum read,
            // it would store 0. Neither of the other constructors sets _transactionID, and a later
            // TillNum change does not update it.
            _transactionID = TillNum;
        }
    
        /// <summary>
        /// Backing fields are hidden from the debugger so watch windows show each value once,
        /// through its property.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _posID;
        /// <summary>
        /// Also the source of _transactionID in the record constructor.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _tillNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _posBatchID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _serialNum;
        /// <summary>
        /// Numeric status paired with the text in _statusName; nothing in this class checks that
        /// the two agree.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _statusCode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _statusName;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _subStatusCode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _subStatusName;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _supervisorID;
        /// <summary>
        /// Used as the SalesMain pump number argument whenever _pumpID is not positive.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _pLUID;
        /// <summary>
        /// Passed unchanged into SalesMain; _fullBarcode and _itemBarcodeEx hold separate values
        /// that ToSalesMain does not consult.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _barcode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _itemCode;
        /// <summary>
        /// Becomes the description-extra argument of the SalesMain entry.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _itemName;
        /// <summary>
        /// Unit price; together with _itemQty and the header's MasterQuantity it gives the void
        /// amount in ToSalesMain.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _itemActualPrice;
        /// <summary>
        /// A double, so it must be cast to decimal for money arithmetic; that cast throws
        /// OverflowException for NaN, infinity or values outside decimal's range.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private double _itemQty;
        /// <summary>
        /// Line amount to which ToSalesMain adds _itemTaxAmount for tickets that are not voided.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _itemTotalAmount;
        /// <summary>
        /// Held as a double like _itemQty but not used by ToSalesMain.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private double _itemWeight;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _itemDiscount;
        /// <summary>
        /// Passed to SalesMain as a nullable decimal in every case, and also added into the amount
        /// when the ticket is not voided.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _itemTaxAmount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _itemAdjustedAmount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _promoID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _shiftControlID;
        /// <summary>
        /// Zero or negative makes ToSalesMain fall back to _pLUID for the pump number.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _pumpID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _grade;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _modifier;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _priceOverride;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _familyId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _addon;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _taxGrp1;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _serialPrompt;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _itemCategory;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _actualCost;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _olaProductCode;
        /// <summary>
        /// The only price field stored as double; converting it to decimal would need the same
        /// overflow care as _itemQty.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private double _itemStdPrice;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _pricetypecode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _paymentTypeId;
        /// <summary>
        /// Sent to SalesMain through ToString, so it always arrives as text, never null.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _discountCode;
        /// <summary>
        /// Holds 0 after a record read with no value but int.MinValue after the dictionary
        /// constructor or in Empty.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _ageVerify;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _itemOwner;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _itemAttributes;
        /// <summary>
        /// A missing date may show up as DateTime.MinValue or as MxConstants.DATETIME_NULL,
        /// depending on which constructor built the object.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _sellByDateTime;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _expirationDateTime;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _batchLotNumber;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _countryOfOriginal;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _itemBarcodeEx;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _itemCodeEx;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _serialPromptEx;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _subManufactureId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _lineDiscountAmount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _fullBarcode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _pumpServerReference;
        /// <summary>
        /// Stored as text, so callers compare strings rather than test a bool.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _isItemInFuelDepartment;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _itemtype;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _pumpMode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _salesPersonId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _averageCostTillItem;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _averageCostItem;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _promoDiscount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _promoexternalID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _averageCostItemPrice;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _totalSavings;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _entryMethodDiscount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _entryMethodTillItem;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _itemHQPrice;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _priceDifference;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _sVCFunction;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _accountNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _accountNumOld;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _transApprovalNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _referenceNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _olaSessionId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _itemDiscountPerUnitofMeasure;
        /// <summary>
        /// Paired with _fuelFlowEnded; the class stores both but never compares them or enforces
        /// their order.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _fuelFlowStarted;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _fuelFlowEnded;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _priceOverrideReasoncode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _comboID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _comboDiscount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _comboexternalID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _accountCompanyName;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _pOSSequence;
        /// <summary>
        /// Last backing field; ToSalesMain does not use it and builds its amount from
        /// _itemTotalAmount and _itemTaxAmount instead.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _totalAmountWithoutLoyalty;
/// <summary>
/// Converts this line into a list holding one SalesMain entry, taking the void status and the
/// quantity multiplier from the ticket header. Normal lines report item type "I", an empty
/// description and ItemTotalAmount plus ItemTaxAmount. For LineVoid and AllVoid tickets the type
/// becomes "F", the description "ItemVoid", and the amount is recomputed as unit price times
/// quantity times MasterQuantity, leaving tax out. The instance is not modified, and a null header
/// throws NullReferenceException at the status check.
/// </summary>
public override SalesMainList ToSalesMain(Brinofen.POS.Retalix.BusinessObjects.Interfaces.IRetalixHeader header)
        {
            // A fresh list on every call, so results of separate calls are independent.
            SalesMainList smList = new SalesMainList();

            // "I" is kept for every status except the two void cases below.
            string itemType = "I";
            // Stays empty, not null, for non-void lines.
            string transDescription = string.Empty;
            // Example: ItemTotalAmount 10.00 and ItemTaxAmount 0.80 give 10.80. The value is read
            // through the virtual properties, so a subclass overriding them changes this amount.
            decimal salesAmount = this.ItemTotalAmount + this.ItemTaxAmount;
            // Only LineVoid and AllVoid are handled; any other TicketTypeStatus keeps the defaults
            // set above.
            switch (header.TypeStatus)
            {
                // A voided single line: the amount is rebuilt from price and quantity rather than
                // taken from ItemTotalAmount.
                case TicketTypeStatus.LineVoid:
                    itemType = "F";
                    transDescription = "ItemVoid";
                    // Example: price 2.50, quantity 3 and MasterQuantity 1 give 7.50;
                    // ItemTotalAmount and the tax amount play no part. The cast of _itemQty to
                    // decimal throws OverflowException for NaN, infinity or out-of-range values.
                    salesAmount = this._itemActualPrice * (decimal)_itemQty * (decimal)header.MasterQuantity;
                    break;
                // Repeats the LineVoid branch exactly, so both statuses yield identical entries.
                case TicketTypeStatus.AllVoid:
                    itemType = "F";
                    transDescription = "ItemVoid";
                    salesAmount = this._itemActualPrice * (decimal)_itemQty * (decimal)header.MasterQuantity;
                    break;
            }

            // The SalesMain constructor takes 26 positional arguments, so their order matters.
            // Only type, description, quantity, amount, pump number, barcode, tax, payment type
            // and item name carry line data; the rest are null or zero. Quantity is _itemQty times
            // MasterQuantity for every status: 2 and 3 report 6. The pump argument picks _pumpID
            // when positive, else _pLUID: pump 0 with PLU 1234 sends 1234, pump 5 sends 5.
            smList.Add(new SalesMain(
                null,
                itemType,
                null,
                transDescription,
                null,
                null,
                null,
                _itemQty * header.MasterQuantity,
                salesAmount, //Amount
                null,
                null,
                null,
                (int)0,
                this._pumpID > 0 ? this._pumpID : this._pLUID,//PumpNumber
                this._barcode,
                0,  
                0,
                0,
                new decimal?(_itemTaxAmount),
                _paymentTypeId.ToString(), 
                null,
                this._itemName,//DescriptionExtra
                null,
                null,
                null,
                null
            ));

            
            // Always exactly one element.
            return smList;
        }
        
        /// <summary>
        /// Every property below follows one pattern: the setter does nothing when the new value
        /// equals the old one; otherwise it stores the value, raises OnPropertyChanged with the
        /// property's own name and sets _items to null so the next Items read rebuilds the
        /// dictionary. The properties are virtual, so a subclass override that skips this body also
        /// skips the cache reset.
        /// </summary>
        public virtual int PosID
        {
            get { return _posID; }
            set
            {
                if (_posID != value)
                {
                    _posID = value;
                    // Listeners receive this literal text, so renaming the property means updating
                    // the string by hand.
                    OnPropertyChanged("PosID");
                    // The cache is cleared after the event, so a handler that reads Items during
                    // the event still gets the previous snapshot if one was built.
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Changing this later does not update _transactionID, which the record constructor copied
        /// once.
        /// </summary>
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
        
        public virtual int StatusCode
        {
            get { return _statusCode; }
            set
            {
                if (_statusCode != value)
                {
                    _statusCode = value;
                    OnPropertyChanged("StatusCode");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// String inequality compares contents ordinally, so assigning an equal string held in a
        /// different object raises no event; null and string.Empty count as different values.
        /// </summary>
        public virtual string StatusName
        {
            get { return _statusName; }
            set
            {
                if (_statusName != value)
                {
                    _statusName = value;
                    OnPropertyChanged("StatusName");
                    _items = null;
                }
            }
        }
        
        public virtual int SubStatusCode
        {
            get { return _subStatusCode; }
            set
            {
                if (_subStatusCode != value)
                {
                    _subStatusCode = value;
                    OnPropertyChanged("SubStatusCode");
                    _items = null;
                }
            }
        }
        
        public virtual string SubStatusName
        {
            get { return _subStatusName; }
            set
            {
                if (_subStatusName != value)
                {
                    _subStatusName = value;
                    OnPropertyChanged("SubStatusName");
                    _items = null;
                }
            }
        }
        
        public virtual int SupervisorID
        {
            get { return _supervisorID; }
            set
            {
                if (_supervisorID != value)
                {
                    _supervisorID = value;
                    OnPropertyChanged("SupervisorID");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Acts as the pump number fallback in ToSalesMain, so changing it can change the SalesMain
        /// entry of a line with no pump.
        /// </summary>
        public virtual int PLUID
        {
            get { return _pLUID; }
            set
            {
                if (_pLUID != value)
                {
                    _pLUID = value;
                    OnPropertyChanged("PLUID");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// The barcode that reaches SalesMain; FullBarcode and ItemBarcodeEx are not substituted
        /// when this is null or empty.
        /// </summary>
        public virtual string Barcode
        {
            get { return _barcode; }
            set
            {
                if (_barcode != value)
                {
                    _barcode = value;
                    OnPropertyChanged("Barcode");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Independent of ItemCodeEx; ToSalesMain uses neither.
        /// </summary>
        public virtual string ItemCode
        {
            get { return _itemCode; }
            set
            {
                if (_itemCode != value)
                {
                    _itemCode = value;
                    OnPropertyChanged("ItemCode");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Travels to SalesMain unchanged as the description-extra argument, null included.
        /// </summary>
        public virtual string ItemName
        {
            get { return _itemName; }
            set
            {
                if (_itemName != value)
                {
                    _itemName = value;
                    OnPropertyChanged("ItemName");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Decimal equality ignores trailing zeros, so replacing 2.5 with 2.50 raises no event and
        /// the stored value keeps its old scale.
        /// </summary>
        public virtual decimal ItemActualPrice
        {
            get { return _itemActualPrice; }
            set
            {
                if (_itemActualPrice != value)
                {
                    _itemActualPrice = value;
                    OnPropertyChanged("ItemActualPrice");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Double comparison: assigning NaN always counts as a change because NaN never equals
        /// itself, while 0.0 and -0.0 count as equal and are not stored.
        /// </summary>
        public virtual double ItemQty
        {
            get { return _itemQty; }
            set
            {
                if (_itemQty != value)
                {
                    _itemQty = value;
                    OnPropertyChanged("ItemQty");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Feeds the non-void amount in ToSalesMain; void tickets ignore it.
        /// </summary>
        public virtual decimal ItemTotalAmount
        {
            get { return _itemTotalAmount; }
            set
            {
                if (_itemTotalAmount != value)
                {
                    _itemTotalAmount = value;
                    OnPropertyChanged("ItemTotalAmount");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// A double like ItemQty, with the same NaN and signed-zero behaviour in the setter;
        /// ToSalesMain does not read it.
        /// </summary>
        public virtual double ItemWeight
        {
            get { return _itemWeight; }
            set
            {
                if (_itemWeight != value)
                {
                    _itemWeight = value;
                    OnPropertyChanged("ItemWeight");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Not subtracted anywhere in this class; ToSalesMain's amount uses only total and tax, or
        /// price and quantity.
        /// </summary>
        public virtual decimal ItemDiscount
        {
            get { return _itemDiscount; }
            set
            {
                if (_itemDiscount != value)
                {
                    _itemDiscount = value;
                    OnPropertyChanged("ItemDiscount");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Reaches SalesMain twice for non-void lines: inside the amount and as the separate tax
        /// argument.
        /// </summary>
        public virtual decimal ItemTaxAmount
        {
            get { return _itemTaxAmount; }
            set
            {
                if (_itemTaxAmount != value)
                {
                    _itemTaxAmount = value;
                    OnPropertyChanged("ItemTaxAmount");
                    _items = null;
                }
            }
        }
        
        public virtual decimal ItemAdjustedAmount
        {
            get { return _itemAdjustedAmount; }
            set
            {
                if (_itemAdjustedAmount != value)
                {
                    _itemAdjustedAmount = value;
                    OnPropertyChanged("ItemAdjustedAmount");
                    _items = null;
                }
            }
        }
        
        public virtual int PromoID
        {
            get { return _promoID; }
            set
            {
                if (_promoID != value)
                {
                    _promoID = value;
                    OnPropertyChanged("PromoID");
                    _items = null;
                }
            }
        }
        
        public virtual int ShiftControlID
        {
            get { return _shiftControlID; }
            set
            {
                if (_shiftControlID != value)
                {
                    _shiftControlID = value;
                    OnPropertyChanged("ShiftControlID");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// A positive value here overrides PLUID as the pump number sent to SalesMain.
        /// </summary>
        public virtual int PumpID
        {
            get { return _pumpID; }
            set
            {
                if (_pumpID != value)
                {
                    _pumpID = value;
                    OnPropertyChanged("PumpID");
                    _items = null;
                }
            }
        }
        
        public virtual int Grade
        {
            get { return _grade; }
            set
            {
                if (_grade != value)
                {
                    _grade = value;
                    OnPropertyChanged("Grade");
                    _items = null;
                }
            }
        }
        
        public virtual string Modifier
        {
            get { return _modifier; }
            set
            {
                if (_modifier != value)
                {
                    _modifier = value;
                    OnPropertyChanged("Modifier");
                    _items = null;
                }
            }
        }
        
        public virtual string PriceOverride
        {
            get { return _priceOverride; }
            set
            {
                if (_priceOverride != value)
                {
                    _priceOverride = value;
                    OnPropertyChanged("PriceOverride");
                    _items = null;
                }
            }
        }
        
        public virtual int FamilyId
        {
            get { return _familyId; }
            set
            {
                if (_familyId != value)
                {
                    _familyId = value;
                    OnPropertyChanged("FamilyId");
                    _items = null;
                }
            }
        }
        
        public virtual string Addon
        {
            get { return _addon; }
            set
            {
                if (_addon != value)
                {
                    _addon = value;
                    OnPropertyChanged("Addon");
                    _items = null;
                }
            }
        }
        
        public virtual int TaxGrp1
        {
            get { return _taxGrp1; }
            set
            {
                if (_taxGrp1 != value)
                {
                    _taxGrp1 = value;
                    OnPropertyChanged("TaxGrp1");
                    _items = null;
                }
            }
        }
        
        public virtual string SerialPrompt
        {
            get { return _serialPrompt; }
            set
            {
                if (_serialPrompt != value)
                {
                    _serialPrompt = value;
                    OnPropertyChanged("SerialPrompt");
                    _items = null;
                }
            }
        }
        
        public virtual int ItemCategory
        {
            get { return _itemCategory; }
            set
            {
                if (_itemCategory != value)
                {
                    _itemCategory = value;
                    OnPropertyChanged("ItemCategory");
                    _items = null;
                }
            }
        }
        
        public virtual decimal ActualCost
        {
            get { return _actualCost; }
            set
            {
                if (_actualCost != value)
                {
                    _actualCost = value;
                    OnPropertyChanged("ActualCost");
                    _items = null;
                }
            }
        }
        
        public virtual string OlaProductCode
        {
            get { return _olaProductCode; }
            set
            {
                if (_olaProductCode != value)
                {
                    _olaProductCode = value;
                    OnPropertyChanged("OlaProductCode");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Stored as double, so setting it follows double equality, unlike the decimal price
        /// properties.
        /// </summary>
        public virtual double ItemStdPrice
        {
            get { return _itemStdPrice; }
            set
            {
                if (_itemStdPrice != value)
                {
                    _itemStdPrice = value;
                    OnPropertyChanged("ItemStdPrice");
                    _items = null;
                }
            }
        }
        
        public virtual int Pricetypecode
        {
            get { return _pricetypecode; }
            set
            {
                if (_pricetypecode != value)
                {
                    _pricetypecode = value;
                    OnPropertyChanged("Pricetypecode");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// ToSalesMain turns this into text, so the integer never reaches SalesMain as a number.
        /// </summary>
        public virtual int PaymentTypeId
        {
            get { return _paymentTypeId; }
            set
            {
                if (_paymentTypeId != value)
                {
                    _paymentTypeId = value;
                    OnPropertyChanged("PaymentTypeId");
                    _items = null;
                }
            }
        }
        
        public virtual int DiscountCode
        {
            get { return _discountCode; }
            set
            {
                if (_discountCode != value)
                {
                    _discountCode = value;
                    OnPropertyChanged("DiscountCode");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Empty assigns int.MinValue through this setter; that differs from a fresh instance's 0,
        /// so it raises an event on the shared Empty object.
        /// </summary>
        public virtual int AgeVerify
        {
            get { return _ageVerify; }
            set
            {
                if (_ageVerify != value)
                {
                    _ageVerify = value;
                    OnPropertyChanged("AgeVerify");
                    _items = null;
                }
            }
        }
        
        public virtual string ItemOwner
        {
            get { return _itemOwner; }
            set
            {
                if (_itemOwner != value)
                {
                    _itemOwner = value;
                    OnPropertyChanged("ItemOwner");
                    _items = null;
                }
            }
        }
        
        public virtual int ItemAttributes
        {
            get { return _itemAttributes; }
            set
            {
                if (_itemAttributes != value)
                {
                    _itemAttributes = value;
                    OnPropertyChanged("ItemAttributes");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// DateTime inequality compares ticks only, so a value that differs only in Kind counts as
        /// equal and is not stored.
        /// </summary>
        public virtual DateTime SellByDateTime
        {
            get { return _sellByDateTime; }
            set
            {
                if (_sellByDateTime != value)
                {
                    _sellByDateTime = value;
                    OnPropertyChanged("SellByDateTime");
                    _items = null;
                }
            }
        }
        
        public virtual DateTime ExpirationDateTime
        {
            get { return _expirationDateTime; }
            set
            {
                if (_expirationDateTime != value)
                {
                    _expirationDateTime = value;
                    OnPropertyChanged("ExpirationDateTime");
                    _items = null;
                }
            }
        }
        
        public virtual string BatchLotNumber
        {
            get { return _batchLotNumber; }
            set
            {
                if (_batchLotNumber != value)
                {
                    _batchLotNumber = value;
                    OnPropertyChanged("BatchLotNumber");
                    _items = null;
                }
            }
        }
        
        public virtual string CountryOfOriginal
        {
            get { return _countryOfOriginal; }
            set
            {
                if (_countryOfOriginal != value)
                {
                    _countryOfOriginal = value;
                    OnPropertyChanged("CountryOfOriginal");
                    _items = null;
                }
            }
        }
        
        public virtual string ItemBarcodeEx
        {
            get { return _itemBarcodeEx; }
            set
            {
                if (_itemBarcodeEx != value)
                {
                    _itemBarcodeEx = value;
                    OnPropertyChanged("ItemBarcodeEx");
                    _items = null;
                }
            }
        }
        
        public virtual string ItemCodeEx
        {
            get { return _itemCodeEx; }
            set
            {
                if (_itemCodeEx != value)
                {
                    _itemCodeEx = value;
                    OnPropertyChanged("ItemCodeEx");
                    _items = null;
                }
            }
        }
        
        public virtual string SerialPromptEx
        {
            get { return _serialPromptEx; }
            set
            {
                if (_serialPromptEx != value)
                {
                    _serialPromptEx = value;
                    OnPropertyChanged("SerialPromptEx");
                    _items = null;
                }
            }
        }
        
        public virtual int SubManufactureId
        {
            get { return _subManufactureId; }
            set
            {
                if (_subManufactureId != value)
                {
                    _subManufactureId = value;
                    OnPropertyChanged("SubManufactureId");
                    _items = null;
                }
            }
        }
        
        public virtual decimal LineDiscountAmount
        {
            get { return _lineDiscountAmount; }
            set
            {
                if (_lineDiscountAmount != value)
                {
                    _lineDiscountAmount = value;
                    OnPropertyChanged("LineDiscountAmount");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// ToSalesMain sends Barcode, not this value.
        /// </summary>
        public virtual string FullBarcode
        {
            get { return _fullBarcode; }
            set
            {
                if (_fullBarcode != value)
                {
                    _fullBarcode = value;
                    OnPropertyChanged("FullBarcode");
                    _items = null;
                }
            }
        }
        
        public virtual int PumpServerReference
        {
            get { return _pumpServerReference; }
            set
            {
                if (_pumpServerReference != value)
                {
                    _pumpServerReference = value;
                    OnPropertyChanged("PumpServerReference");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Text, not bool: the setter compares strings, so "Y" and "y" count as different values.
        /// </summary>
        public virtual string IsItemInFuelDepartment
        {
            get { return _isItemInFuelDepartment; }
            set
            {
                if (_isItemInFuelDepartment != value)
                {
                    _isItemInFuelDepartment = value;
                    OnPropertyChanged("IsItemInFuelDepartment");
                    _items = null;
                }
            }
        }
        
        public virtual string Itemtype
        {
            get { return _itemtype; }
            set
            {
                if (_itemtype != value)
                {
                    _itemtype = value;
                    OnPropertyChanged("Itemtype");
                    _items = null;
                }
            }
        }
        
        public virtual string PumpMode
        {
            get { return _pumpMode; }
            set
            {
                if (_pumpMode != value)
                {
                    _pumpMode = value;
                    OnPropertyChanged("PumpMode");
                    _items = null;
                }
            }
        }
        
        public virtual int SalesPersonId
        {
            get { return _salesPersonId; }
            set
            {
                if (_salesPersonId != value)
                {
                    _salesPersonId = value;
                    OnPropertyChanged("SalesPersonId");
                    _items = null;
                }
            }
        }
        
        public virtual decimal AverageCostTillItem
        {
            get { return _averageCostTillItem; }
            set
            {
                if (_averageCostTillItem != value)
                {
                    _averageCostTillItem = value;
                    OnPropertyChanged("AverageCostTillItem");
                    _items = null;
                }
            }
        }
        
        public virtual decimal AverageCostItem
        {
            get { return _averageCostItem; }
            set
            {
                if (_averageCostItem != value)
                {
                    _averageCostItem = value;
                    OnPropertyChanged("AverageCostItem");
                    _items = null;
                }
            }
        }
        
        public virtual decimal PromoDiscount
        {
            get { return _promoDiscount; }
            set
            {
                if (_promoDiscount != value)
                {
                    _promoDiscount = value;
                    OnPropertyChanged("PromoDiscount");
                    _items = null;
                }
            }
        }
        
        public virtual int PromoexternalID
        {
            get { return _promoexternalID; }
            set
            {
                if (_promoexternalID != value)
                {
                    _promoexternalID = value;
                    OnPropertyChanged("PromoexternalID");
                    _items = null;
                }
            }
        }
        
        public virtual decimal AverageCostItemPrice
        {
            get { return _averageCostItemPrice; }
            set
            {
                if (_averageCostItemPrice != value)
                {
                    _averageCostItemPrice = value;
                    OnPropertyChanged("AverageCostItemPrice");
                    _items = null;
                }
            }
        }
        
        public virtual decimal TotalSavings
        {
            get { return _totalSavings; }
            set
            {
                if (_totalSavings != value)
                {
                    _totalSavings = value;
                    OnPropertyChanged("TotalSavings");
                    _items = null;
                }
            }
        }
        
        public virtual string EntryMethodDiscount
        {
            get { return _entryMethodDiscount; }
            set
            {
                if (_entryMethodDiscount != value)
                {
                    _entryMethodDiscount = value;
                    OnPropertyChanged("EntryMethodDiscount");
                    _items = null;
                }
            }
        }
        
        public virtual int EntryMethodTillItem
        {
            get { return _entryMethodTillItem; }
            set
            {
                if (_entryMethodTillItem != value)
                {
                    _entryMethodTillItem = value;
                    OnPropertyChanged("EntryMethodTillItem");
                    _items = null;
                }
            }
        }
        
        public virtual decimal ItemHQPrice
        {
            get { return _itemHQPrice; }
            set
            {
                if (_itemHQPrice != value)
                {
                    _itemHQPrice = value;
                    OnPropertyChanged("ItemHQPrice");
                    _items = null;
                }
            }
        }
        
        public virtual string PriceDifference
        {
            get { return _priceDifference; }
            set
            {
                if (_priceDifference != value)
                {
                    _priceDifference = value;
                    OnPropertyChanged("PriceDifference");
                    _items = null;
                }
            }
        }
        
        public virtual int SVCFunction
        {
            get { return _sVCFunction; }
            set
            {
                if (_sVCFunction != value)
                {
                    _sVCFunction = value;
                    OnPropertyChanged("SVCFunction");
                    _items = null;
                }
            }
        }
        
        public virtual string AccountNum
        {
            get { return _accountNum; }
            set
            {
                if (_accountNum != value)
                {
                    _accountNum = value;
                    OnPropertyChanged("AccountNum");
                    _items = null;
                }
            }
        }
        
        public virtual string AccountNumOld
        {
            get { return _accountNumOld; }
            set
            {
                if (_accountNumOld != value)
                {
                    _accountNumOld = value;
                    OnPropertyChanged("AccountNumOld");
                    _items = null;
                }
            }
        }
        
        public virtual string TransApprovalNum
        {
            get { return _transApprovalNum; }
            set
            {
                if (_transApprovalNum != value)
                {
                    _transApprovalNum = value;
                    OnPropertyChanged("TransApprovalNum");
                    _items = null;
                }
            }
        }
        
        public virtual string ReferenceNum
        {
            get { return _referenceNum; }
            set
            {
                if (_referenceNum != value)
                {
                    _referenceNum = value;
                    OnPropertyChanged("ReferenceNum");
                    _items = null;
                }
            }
        }
        
        public virtual int OlaSessionId
        {
            get { return _olaSessionId; }
            set
            {
                if (_olaSessionId != value)
                {
                    _olaSessionId = value;
                    OnPropertyChanged("OlaSessionId");
                    _items = null;
                }
            }
        }
        
        public virtual decimal ItemDiscountPerUnitofMeasure
        {
            get { return _itemDiscountPerUnitofMeasure; }
            set
            {
                if (_itemDiscountPerUnitofMeasure != value)
                {
                    _itemDiscountPerUnitofMeasure = value;
                    OnPropertyChanged("ItemDiscountPerUnitofMeasure");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Neither this setter nor FuelFlowEnded's checks that start comes before end.
        /// </summary>
        public virtual DateTime FuelFlowStarted
        {
            get { return _fuelFlowStarted; }
            set
            {
                if (_fuelFlowStarted != value)
                {
                    _fuelFlowStarted = value;
                    OnPropertyChanged("FuelFlowStarted");
                    _items = null;
                }
            }
        }
        
        public virtual DateTime FuelFlowEnded
        {
            get { return _fuelFlowEnded; }
            set
            {
                if (_fuelFlowEnded != value)
                {
                    _fuelFlowEnded = value;
                    OnPropertyChanged("FuelFlowEnded");
                    _items = null;
                }
            }
        }
        
        public virtual int PriceOverrideReasoncode
        {
            get { return _priceOverrideReasoncode; }
            set
            {
                if (_priceOverrideReasoncode != value)
                {
                    _priceOverrideReasoncode = value;
                    OnPropertyChanged("PriceOverrideReasoncode");
                    _items = null;
                }
            }
        }
        
        public virtual int ComboID
        {
            get { return _comboID; }
            set
            {
                if (_comboID != value)
                {
                    _comboID = value;
                    OnPropertyChanged("ComboID");
                    _items = null;
                }
            }
        }
        
        public virtual decimal ComboDiscount
        {
            get { return _comboDiscount; }
            set
            {
                if (_comboDiscount != value)
                {
                    _comboDiscount = value;
                    OnPropertyChanged("ComboDiscount");
                    _items = null;
                }
            }
        }
        
        public virtual int ComboexternalID
        {
            get { return _comboexternalID; }
            set
            {
                if (_comboexternalID != value)
                {
                    _comboexternalID = value;
                    OnPropertyChanged("ComboexternalID");
                    _items = null;
                }
            }
        }
        
        public virtual string AccountCompanyName
        {
            get { return _accountCompanyName; }
            set
            {
                if (_accountCompanyName != value)
                {
                    _accountCompanyName = value;
                    OnPropertyChanged("AccountCompanyName");
                    _items = null;
                }
            }
        }
        
        public virtual int POSSequence
        {
            get { return _pOSSequence; }
            set
            {
                if (_pOSSequence != value)
                {
                    _pOSSequence = value;
                    OnPropertyChanged("POSSequence");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Last property; Items and PropertyInformation also end with it.
        /// </summary>
        public virtual decimal TotalAmountWithoutLoyalty
        {
            get { return _totalAmountWithoutLoyalty; }
            set
            {
                if (_totalAmountWithoutLoyalty != value)
                {
                    _totalAmountWithoutLoyalty = value;
                    OnPropertyChanged("TotalAmountWithoutLoyalty");
                    _items = null;
                }
            }
        }
        
        /// <summary>
        /// Leaves every field at its runtime default: 0, null strings and default(DateTime), which
        /// equals DateTime.MinValue. The other two constructors chain to it, and Empty starts from
        /// it; XmlSerializer also needs a public parameterless constructor.
        /// </summary>
        public TicketItemLine() {}
        
        /// <summary>
        /// Copies each argument straight into its field, so no validation runs, no event fires and
        /// _items stays null. Unlike the record constructor it leaves _transactionID untouched and
        /// keeps string arguments exactly as given, null included. Parameters of the same type can
        /// be swapped without a compile error, so callers have to follow the enum order.
        /// </summary>
        public TicketItemLine(int posID, int tillNum, int posBatchID, int serialNum, int statusCode, string statusName, int subStatusCode, string subStatusName, int supervisorID, int pLUID, string barcode, string itemCode, string itemName, decimal itemActualPrice, double itemQty, decimal itemTotalAmount, double itemWeight, decimal itemDiscount, decimal itemTaxAmount, decimal itemAdjustedAmount, int promoID, int shiftControlID, int pumpID, int grade, string modifier, string priceOverride, int familyId, string addon, int taxGrp1, string serialPrompt, int itemCategory, decimal actualCost, string olaProductCode, double itemStdPrice, int pricetypecode, int paymentTypeId, int discountCode, int ageVerify, string itemOwner, int itemAttributes, DateTime sellByDateTime, DateTime expirationDateTime, string batchLotNumber, string countryOfOriginal, string itemBarcodeEx, string itemCodeEx, string serialPromptEx, int subManufactureId, decimal lineDiscountAmount, string fullBarcode, int pumpServerReference, string isItemInFuelDepartment, string itemtype, string pumpMode, int salesPersonId, decimal averageCostTillItem, decimal averageCostItem, decimal promoDiscount, int promoexternalID, decimal averageCostItemPrice, decimal totalSavings, string entryMethodDiscount, int entryMethodTillItem, decimal itemHQPrice, string priceDifference, int sVCFunction, string accountNum, string accountNumOld, string transApprovalNum, string referenceNum, int olaSessionId, decimal itemDiscountPerUnitofMeasure, DateTime fuelFlowStarted, DateTime fuelFlowEnded, int priceOverrideReasoncode, int comboID, decimal comboDiscount, int comboexternalID, string accountCompanyName, int pOSSequence, decimal totalAmountWithoutLoyalty) : this()
        {
            this._posID = posID;
            this._tillNum = tillNum;
            this._posBatchID = posBatchID;
            this._serialNum = serialNum;
            this._statusCode = statusCode;
            this._statusName = statusName;
            this._subStatusCode = subStatusCode;
            this._subStatusName = subStatusName;
            this._supervisorID = supervisorID;
            this._pLUID = pLUID;
            this._barcode = barcode;
            this._itemCode = itemCode;
            this._itemName = itemName;
            this._itemActualPrice = itemActualPrice;
            this._itemQty = itemQty;
            this._itemTotalAmount = itemTotalAmount;
            this._itemWeight = itemWeight;
            this._itemDiscount = itemDiscount;
            this._itemTaxAmount = itemTaxAmount;
            this._itemAdjustedAmount = itemAdjustedAmount;
            this._promoID = promoID;
            this._shiftControlID = shiftControlID;
            this._pumpID = pumpID;
            this._grade = grade;
            this._modifier = modifier;
            this._priceOverride = priceOverride;
            this._familyId = familyId;
            this._addon = addon;
            this._taxGrp1 = taxGrp1;
            this._serialPrompt = serialPrompt;
            this._itemCategory = itemCategory;
            this._actualCost = actualCost;
            this._olaProductCode = olaProductCode;
            this._itemStdPrice = itemStdPrice;
            this._pricetypecode = pricetypecode;
            this._paymentTypeId = paymentTypeId;
            this._discountCode = discountCode;
            this._ageVerify = ageVerify;
            this._itemOwner = itemOwner;
            this._itemAttributes = itemAttributes;
            this._sellByDateTime = sellByDateTime;
            this._expirationDateTime = expirationDateTime;
            this._batchLotNumber = batchLotNumber;
            this._countryOfOriginal = countryOfOriginal;
            this._itemBarcodeEx = itemBarcodeEx;
            this._itemCodeEx = itemCodeEx;
            this._serialPromptEx = serialPromptEx;
            this._subManufactureId = subManufactureId;
            this._lineDiscountAmount = lineDiscountAmount;
            this._fullBarcode = fullBarcode;
            this._pumpServerReference = pumpServerReference;
            this._isItemInFuelDepartment = isItemInFuelDepartment;
            this._itemtype = itemtype;
            this._pumpMode = pumpMode;
            this._salesPersonId = salesPersonId;
            this._averageCostTillItem = averageCostTillItem;
            this._averageCostItem = averageCostItem;
            this._promoDiscount = promoDiscount;
            this._promoexternalID = promoexternalID;
            this._averageCostItemPrice = averageCostItemPrice;
            this._totalSavings = totalSavings;
            this._entryMethodDiscount = entryMethodDiscount;
            this._entryMethodTillItem = entryMethodTillItem;
            this._itemHQPrice = itemHQPrice;
            this._priceDifference = priceDifference;
            this._sVCFunction = sVCFunction;
            this._accountNum = accountNum;
            this._accountNumOld = accountNumOld;
            this._transApprovalNum = transApprovalNum;
            this._referenceNum = referenceNum;
            this._olaSessionId = olaSessionId;
            this._itemDiscountPerUnitofMeasure = itemDiscountPerUnitofMeasure;
            this._fuelFlowStarted = fuelFlowStarted;
            this._fuelFlowEnded = fuelFlowEnded;
            this._priceOverrideReasoncode = priceOverrideReasoncode;
            this._comboID = comboID;
            this._comboDiscount = comboDiscount;
            this._comboexternalID = comboexternalID;
            this._accountCompanyName = accountCompanyName;
            this._pOSSequence = pOSSequence;
            this._totalAmountWithoutLoyalty = totalAmountWithoutLoyalty;
        }
        
        /// <summary>
        /// Rebuilds a line from a dictionary keyed by property name, the same keys Items produces,
        /// so a dictionary taken from Items can restore these values. The third argument of each
        /// call is the fallback: null for text, 0, decimal.Zero or 0.0D for numbers, int.MinValue
        /// for AgeVerify and MxConstants.DATETIME_NULL for dates. How a present key with a value of
        /// another type is handled is up to DataHelper. _transactionID is not set.
        /// </summary>
        public TicketItemLine(IDictionary dictionary) : this()
        {
            _posID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosID", 0);
            _tillNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TillNum", 0);
            _posBatchID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosBatchID", 0);
            _serialNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SerialNum", 0);
            _statusCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "StatusCode", 0);
            // Strings fall back to null on this path, not string.Empty as in the record
            // constructor.
            _statusName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "StatusName", null);
            _subStatusCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SubStatusCode", 0);
            _subStatusName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "SubStatusName", null);
            _supervisorID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SupervisorID", 0);
            _pLUID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PLUID", 0);
            _barcode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Barcode", null);
            _itemCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ItemCode", null);
            _itemName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ItemName", null);
            _itemActualPrice = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ItemActualPrice", decimal.Zero);
            _itemQty = DataHelper.TryGetValueFromDictionary<double>(dictionary, "ItemQty", 0.0D);
            _itemTotalAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ItemTotalAmount", decimal.Zero);
            _itemWeight = DataHelper.TryGetValueFromDictionary<double>(dictionary, "ItemWeight", 0.0D);
            _itemDiscount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ItemDiscount", decimal.Zero);
            _itemTaxAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ItemTaxAmount", decimal.Zero);
            _itemAdjustedAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ItemAdjustedAmount", decimal.Zero);
            _promoID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PromoID", 0);
            _shiftControlID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ShiftControlID", 0);
            _pumpID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PumpID", 0);
            _grade = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Grade", 0);
            _modifier = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Modifier", null);
            _priceOverride = DataHelper.TryGetValueFromDictionary<string>(dictionary, "PriceOverride", null);
            _familyId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "FamilyId", 0);
            _addon = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Addon", null);
            _taxGrp1 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TaxGrp1", 0);
            _serialPrompt = DataHelper.TryGetValueFromDictionary<string>(dictionary, "SerialPrompt", null);
            _itemCategory = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ItemCategory", 0);
            _actualCost = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ActualCost", decimal.Zero);
            _olaProductCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "OlaProductCode", null);
            _itemStdPrice = DataHelper.TryGetValueFromDictionary<double>(dictionary, "ItemStdPrice", 0.0D);
            _pricetypecode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Pricetypecode", 0);
            _paymentTypeId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PaymentTypeId", 0);
            _discountCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "DiscountCode", 0);
            // int.MinValue, not 0, is the AgeVerify fallback, matching Empty rather than the
            // record constructor.
            _ageVerify = DataHelper.TryGetValueFromDictionary<int>(dictionary, "AgeVerify", int.MinValue);
            _itemOwner = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ItemOwner", null);
            _itemAttributes = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ItemAttributes", 0);
            // MxConstants.DATETIME_NULL matches the date value Empty uses, not the
            // DateTime.MinValue of the record path.
            _sellByDateTime = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "SellByDateTime", MxConstants.DATETIME_NULL);
            _expirationDateTime = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "ExpirationDateTime", MxConstants.DATETIME_NULL);
            _batchLotNumber = DataHelper.TryGetValueFromDictionary<string>(dictionary, "BatchLotNumber", null);
            _countryOfOriginal = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CountryOfOriginal", null);
            _itemBarcodeEx = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ItemBarcodeEx", null);
            _itemCodeEx = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ItemCodeEx", null);
            _serialPromptEx = DataHelper.TryGetValueFromDictionary<string>(dictionary, "SerialPromptEx", null);
            _subManufactureId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SubManufactureId", 0);
            _lineDiscountAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "LineDiscountAmount", decimal.Zero);
            _fullBarcode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "FullBarcode", null);
            _pumpServerReference = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PumpServerReference", 0);
            _isItemInFuelDepartment = DataHelper.TryGetValueFromDictionary<string>(dictionary, "IsItemInFuelDepartment", null);
            _itemtype = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Itemtype", null);
            _pumpMode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "PumpMode", null);
            _salesPersonId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SalesPersonId", 0);
            _averageCostTillItem = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "AverageCostTillItem", decimal.Zero);
            _averageCostItem = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "AverageCostItem", decimal.Zero);
            _promoDiscount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "PromoDiscount", decimal.Zero);
            _promoexternalID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PromoexternalID", 0);
            _averageCostItemPrice = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "AverageCostItemPrice", decimal.Zero);
            _totalSavings = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "TotalSavings", decimal.Zero);
            _entryMethodDiscount = DataHelper.TryGetValueFromDictionary<string>(dictionary, "EntryMethodDiscount", null);
            _entryMethodTillItem = DataHelper.TryGetValueFromDictionary<int>(dictionary, "EntryMethodTillItem", 0);
            _itemHQPrice = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ItemHQPrice", decimal.Zero);
            _priceDifference = DataHelper.TryGetValueFromDictionary<string>(dictionary, "PriceDifference", null);
            _sVCFunction = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SVCFunction", 0);
            _accountNum = DataHelper.TryGetValueFromDictionary<string>(dictionary, "AccountNum", null);
            _accountNumOld = DataHelper.TryGetValueFromDictionary<string>(dictionary, "AccountNumOld", null);
            _transApprovalNum = DataHelper.TryGetValueFromDictionary<string>(dictionary, "TransApprovalNum", null);
            _referenceNum = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ReferenceNum", null);
            _olaSessionId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "OlaSessionId", 0);
            _itemDiscountPerUnitofMeasure = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ItemDiscountPerUnitofMeasure", decimal.Zero);
            _fuelFlowStarted = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "FuelFlowStarted", MxConstants.DATETIME_NULL);
            _fuelFlowEnded = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "FuelFlowEnded", MxConstants.DATETIME_NULL);
            _priceOverrideReasoncode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PriceOverrideReasoncode", 0);
            _comboID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ComboID", 0);
            _comboDiscount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ComboDiscount", decimal.Zero);
            _comboexternalID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ComboexternalID", 0);
            _accountCompanyName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "AccountCompanyName", null);
            _pOSSequence = DataHelper.TryGetValueFromDictionary<int>(dictionary, "POSSequence", 0);
            _totalAmountWithoutLoyalty = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "TotalAmountWithoutLoyalty", decimal.Zero);
        }
        
        /// <summary>
        /// Cache behind Items; null means it must be rebuilt. Every setter clears it, and none of
        /// the constructors fills it.
        /// </summary>
        private Dictionary<string, object> _items;
        
        /// <summary>
        /// XmlSerializer cannot serialize Dictionary&lt;string, object&gt;, so Items is excluded
        /// and only the individual properties are written.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built at most once between changes: 81 entries in enum order, each key equal to
                // its property name. Values are boxed copies of the fields at build time, so the
                // dictionary reflects only what was stored before it was built.
                if (_items == null) {
                    _items = new Dictionary<string, object>();
                    // Dictionary.Add throws ArgumentException on a repeated key, so each name may
                    // appear only once in this list.
                    _items.Add("PosID", _posID);
                    _items.Add("TillNum", _tillNum);
                    _items.Add("PosBatchID", _posBatchID);
                    _items.Add("SerialNum", _serialNum);
                    _items.Add("StatusCode", _statusCode);
                    _items.Add("StatusName", _statusName);
                    _items.Add("SubStatusCode", _subStatusCode);
                    _items.Add("SubStatusName", _subStatusName);
                    _items.Add("SupervisorID", _supervisorID);
                    _items.Add("PLUID", _pLUID);
                    _items.Add("Barcode", _barcode);
                    _items.Add("ItemCode", _itemCode);
                    _items.Add("ItemName", _itemName);
                    _items.Add("ItemActualPrice", _itemActualPrice);
                    _items.Add("ItemQty", _itemQty);
                    _items.Add("ItemTotalAmount", _itemTotalAmount);
                    _items.Add("ItemWeight", _itemWeight);
                    _items.Add("ItemDiscount", _itemDiscount);
                    _items.Add("ItemTaxAmount", _itemTaxAmount);
                    _items.Add("ItemAdjustedAmount", _itemAdjustedAmount);
                    _items.Add("PromoID", _promoID);
                    _items.Add("ShiftControlID", _shiftControlID);
                    _items.Add("PumpID", _pumpID);
                    _items.Add("Grade", _grade);
                    _items.Add("Modifier", _modifier);
                    _items.Add("PriceOverride", _priceOverride);
                    _items.Add("FamilyId", _familyId);
                    _items.Add("Addon", _addon);
                    _items.Add("TaxGrp1", _taxGrp1);
                    _items.Add("SerialPrompt", _serialPrompt);
                    _items.Add("ItemCategory", _itemCategory);
                    _items.Add("ActualCost", _actualCost);
                    _items.Add("OlaProductCode", _olaProductCode);
                    _items.Add("ItemStdPrice", _itemStdPrice);
                    _items.Add("Pricetypecode", _pricetypecode);
                    _items.Add("PaymentTypeId", _paymentTypeId);
                    _items.Add("DiscountCode", _discountCode);
                    _items.Add("AgeVerify", _ageVerify);
                    _items.Add("ItemOwner", _itemOwner);
                    _items.Add("ItemAttributes", _itemAttributes);
                    _items.Add("SellByDateTime", _sellByDateTime);
                    _items.Add("ExpirationDateTime", _expirationDateTime);
                    _items.Add("BatchLotNumber", _batchLotNumber);
                    _items.Add("CountryOfOriginal", _countryOfOriginal);
                    _items.Add("ItemBarcodeEx", _itemBarcodeEx);
                    _items.Add("ItemCodeEx", _itemCodeEx);
                    _items.Add("SerialPromptEx", _serialPromptEx);
                    _items.Add("SubManufactureId", _subManufactureId);
                    _items.Add("LineDiscountAmount", _lineDiscountAmount);
                    _items.Add("FullBarcode", _fullBarcode);
                    _items.Add("PumpServerReference", _pumpServerReference);
                    _items.Add("IsItemInFuelDepartment", _isItemInFuelDepartment);
                    _items.Add("Itemtype", _itemtype);
                    _items.Add("PumpMode", _pumpMode);
                    _items.Add("SalesPersonId", _salesPersonId);
                    _items.Add("AverageCostTillItem", _averageCostTillItem);
                    _items.Add("AverageCostItem", _averageCostItem);
                    _items.Add("PromoDiscount", _promoDiscount);
                    _items.Add("PromoexternalID", _promoexternalID);
                    _items.Add("AverageCostItemPrice", _averageCostItemPrice);
                    _items.Add("TotalSavings", _totalSavings);
                    _items.Add("EntryMethodDiscount", _entryMethodDiscount);
                    _items.Add("EntryMethodTillItem", _entryMethodTillItem);
                    _items.Add("ItemHQPrice", _itemHQPrice);
                    _items.Add("PriceDifference", _priceDifference);
                    _items.Add("SVCFunction", _sVCFunction);
                    _items.Add("AccountNum", _accountNum);
                    _items.Add("AccountNumOld", _accountNumOld);
                    _items.Add("TransApprovalNum", _transApprovalNum);
                    _items.Add("ReferenceNum", _referenceNum);
                    _items.Add("OlaSessionId", _olaSessionId);
                    _items.Add("ItemDiscountPerUnitofMeasure", _itemDiscountPerUnitofMeasure);
                    _items.Add("FuelFlowStarted", _fuelFlowStarted);
                    _items.Add("FuelFlowEnded", _fuelFlowEnded);
                    _items.Add("PriceOverrideReasoncode", _priceOverrideReasoncode);
                    _items.Add("ComboID", _comboID);
                    _items.Add("ComboDiscount", _comboDiscount);
                    _items.Add("ComboexternalID", _comboexternalID);
                    _items.Add("AccountCompanyName", _accountCompanyName);
                    _items.Add("POSSequence", _pOSSequence);
                    _items.Add("TotalAmountWithoutLoyalty", _totalAmountWithoutLoyalty);
                }
                // Returns the cached instance itself; a caller that edits it changes what later
                // readers see until a setter clears the cache, and such edits never reach the
                // fields.
                return _items;
            }
        }
        
        /// <summary>
        /// Backing store for Empty; created on first access and kept for the life of the type.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static TicketItemLine _empty;
        
        /// <summary>
        /// Returns one shared line whose fields hold the blank values also used by the dictionary
        /// constructor: 0, null, decimal.Zero, 0.0, int.MinValue for AgeVerify and
        /// MxConstants.DATETIME_NULL for dates. Values are assigned through the public setters, so
        /// any assignment that differs from a fresh instance raises OnPropertyChanged. Every caller
        /// receives the same reference.
        /// </summary>
        public static TicketItemLine Empty
        {
            get
            {
                if ((TicketItemLine._empty == null)) {
                    TicketItemLine._empty = new TicketItemLine();
                    // On a fresh instance the field already holds 0, so the setter does nothing;
                    // these lines change state only where the target differs from the default.
                    TicketItemLine._empty.PosID = 0;
                    TicketItemLine._empty.TillNum = 0;
                    TicketItemLine._empty.PosBatchID = 0;
                    TicketItemLine._empty.SerialNum = 0;
                    TicketItemLine._empty.StatusCode = 0;
                    TicketItemLine._empty.StatusName = null;
                    TicketItemLine._empty.SubStatusCode = 0;
                    TicketItemLine._empty.SubStatusName = null;
                    TicketItemLine._empty.SupervisorID = 0;
                    TicketItemLine._empty.PLUID = 0;
                    TicketItemLine._empty.Barcode = null;
                    TicketItemLine._empty.ItemCode = null;
                    TicketItemLine._empty.ItemName = null;
                    TicketItemLine._empty.ItemActualPrice = decimal.Zero;
                    TicketItemLine._empty.ItemQty = 0.0;
                    TicketItemLine._empty.ItemTotalAmount = decimal.Zero;
                    TicketItemLine._empty.ItemWeight = 0.0;
                    TicketItemLine._empty.ItemDiscount = decimal.Zero;
                    TicketItemLine._empty.ItemTaxAmount = decimal.Zero;
                    TicketItemLine._empty.ItemAdjustedAmount = decimal.Zero;
                    TicketItemLine._empty.PromoID = 0;
                    TicketItemLine._empty.ShiftControlID = 0;
                    TicketItemLine._empty.PumpID = 0;
                    TicketItemLine._empty.Grade = 0;
                    TicketItemLine._empty.Modifier = null;
                    TicketItemLine._empty.PriceOverride = null;
                    TicketItemLine._empty.FamilyId = 0;
                    TicketItemLine._empty.Addon = null;
                    TicketItemLine._empty.TaxGrp1 = 0;
                    TicketItemLine._empty.SerialPrompt = null;
                    TicketItemLine._empty.ItemCategory = 0;
                    TicketItemLine._empty.ActualCost = decimal.Zero;
                    TicketItemLine._empty.OlaProductCode = null;
                    TicketItemLine._empty.ItemStdPrice = 0.0;
                    TicketItemLine._empty.Pricetypecode = 0;
                    TicketItemLine._empty.PaymentTypeId = 0;
                    TicketItemLine._empty.DiscountCode = 0;
                    // Always differs from the fresh instance's 0, so this assignment raises an
                    // event and clears _items.
                    TicketItemLine._empty.AgeVerify = int.MinValue;
                    TicketItemLine._empty.ItemOwner = null;
                    TicketItemLine._empty.ItemAttributes = 0;
                    // Whether this stores anything depends on MxConstants.DATETIME_NULL differing
                    // from default(DateTime), which the setter's inequality check decides.
                    TicketItemLine._empty.SellByDateTime = MxConstants.DATETIME_NULL;
                    TicketItemLine._empty.ExpirationDateTime = MxConstants.DATETIME_NULL;
                    TicketItemLine._empty.BatchLotNumber = null;
                    TicketItemLine._empty.CountryOfOriginal = null;
                    TicketItemLine._empty.ItemBarcodeEx = null;
                    TicketItemLine._empty.ItemCodeEx = null;
                    TicketItemLine._empty.SerialPromptEx = null;
                    TicketItemLine._empty.SubManufactureId = 0;
                    TicketItemLine._empty.LineDiscountAmount = decimal.Zero;
                    TicketItemLine._empty.FullBarcode = null;
                    TicketItemLine._empty.PumpServerReference = 0;
                    TicketItemLine._empty.IsItemInFuelDepartment = null;
                    TicketItemLine._empty.Itemtype = null;
                    TicketItemLine._empty.PumpMode = null;
                    TicketItemLine._empty.SalesPersonId = 0;
                    TicketItemLine._empty.AverageCostTillItem = decimal.Zero;
                    TicketItemLine._empty.AverageCostItem = decimal.Zero;
                    TicketItemLine._empty.PromoDiscount = decimal.Zero;
                    TicketItemLine._empty.PromoexternalID = 0;
                    TicketItemLine._empty.AverageCostItemPrice = decimal.Zero;
                    TicketItemLine._empty.TotalSavings = decimal.Zero;
                    TicketItemLine._empty.EntryMethodDiscount = null;
                    TicketItemLine._empty.EntryMethodTillItem = 0;
                    TicketItemLine._empty.ItemHQPrice = decimal.Zero;
                    TicketItemLine._empty.PriceDifference = null;
                    TicketItemLine._empty.SVCFunction = 0;
                    TicketItemLine._empty.AccountNum = null;
                    TicketItemLine._empty.AccountNumOld = null;
                    TicketItemLine._empty.TransApprovalNum = null;
                    TicketItemLine._empty.ReferenceNum = null;
                    TicketItemLine._empty.OlaSessionId = 0;
                    TicketItemLine._empty.ItemDiscountPerUnitofMeasure = decimal.Zero;
                    TicketItemLine._empty.FuelFlowStarted = MxConstants.DATETIME_NULL;
                    TicketItemLine._empty.FuelFlowEnded = MxConstants.DATETIME_NULL;
                    TicketItemLine._empty.PriceOverrideReasoncode = 0;
                    TicketItemLine._empty.ComboID = 0;
                    TicketItemLine._empty.ComboDiscount = decimal.Zero;
                    TicketItemLine._empty.ComboexternalID = 0;
                    TicketItemLine._empty.AccountCompanyName = null;
                    TicketItemLine._empty.POSSequence = 0;
                    TicketItemLine._empty.TotalAmountWithoutLoyalty = decimal.Zero;
                }
                return TicketItemLine._empty;
            }
        }
        
        /// <summary>
        /// Returns reflection metadata for 81 public properties in the same order as the enum and
        /// Items. Each name is looked up by string with Type.GetProperty, which returns null for a
        /// name that does not exist, and that null is what gets passed to Add; a renamed property
        /// must therefore be renamed here too. A new collection is built on every call.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection infos = new PropertyInfoCollection();
            // Being static, the method describes TicketItemLine itself; inherited members such as
            // Items and the void-handling ToSalesMain are not listed.
            Type classType = typeof(TicketItemLine);
            infos.Add(classType.GetProperty("PosID"));
            infos.Add(classType.GetProperty("TillNum"));
            infos.Add(classType.GetProperty("PosBatchID"));
            infos.Add(classType.GetProperty("SerialNum"));
            infos.Add(classType.GetProperty("StatusCode"));
            infos.Add(classType.GetProperty("StatusName"));
            infos.Add(classType.GetProperty("SubStatusCode"));
            infos.Add(classType.GetProperty("SubStatusName"));
            infos.Add(classType.GetProperty("SupervisorID"));
            infos.Add(classType.GetProperty("PLUID"));
            infos.Add(classType.GetProperty("Barcode"));
            infos.Add(classType.GetProperty("ItemCode"));
            infos.Add(classType.GetProperty("ItemName"));
            infos.Add(classType.GetProperty("ItemActualPrice"));
            infos.Add(classType.GetProperty("ItemQty"));
            infos.Add(classType.GetProperty("ItemTotalAmount"));
            infos.Add(classType.GetProperty("ItemWeight"));
            infos.Add(classType.GetProperty("ItemDiscount"));
            infos.Add(classType.GetProperty("ItemTaxAmount"));
            infos.Add(classType.GetProperty("ItemAdjustedAmount"));
            infos.Add(classType.GetProperty("PromoID"));
            infos.Add(classType.GetProperty("ShiftControlID"));
            infos.Add(classType.GetProperty("PumpID"));
            infos.Add(classType.GetProperty("Grade"));
            infos.Add(classType.GetProperty("Modifier"));
            infos.Add(classType.GetProperty("PriceOverride"));
            infos.Add(classType.GetProperty("FamilyId"));
            infos.Add(classType.GetProperty("Addon"));
            infos.Add(classType.GetProperty("TaxGrp1"));
            infos.Add(classType.GetProperty("SerialPrompt"));
            infos.Add(classType.GetProperty("ItemCategory"));
            infos.Add(classType.GetProperty("ActualCost"));
            infos.Add(classType.GetProperty("OlaProductCode"));
            infos.Add(classType.GetProperty("ItemStdPrice"));
            infos.Add(classType.GetProperty("Pricetypecode"));
            infos.Add(classType.GetProperty("PaymentTypeId"));
            infos.Add(classType.GetProperty("DiscountCode"));
            infos.Add(classType.GetProperty("AgeVerify"));
            infos.Add(classType.GetProperty("ItemOwner"));
            infos.Add(classType.GetProperty("ItemAttributes"));
            infos.Add(classType.GetProperty("SellByDateTime"));
            infos.Add(classType.GetProperty("ExpirationDateTime"));
            infos.Add(classType.GetProperty("BatchLotNumber"));
            infos.Add(classType.GetProperty("CountryOfOriginal"));
            infos.Add(classType.GetProperty("ItemBarcodeEx"));
            infos.Add(classType.GetProperty("ItemCodeEx"));
            infos.Add(classType.GetProperty("SerialPromptEx"));
            infos.Add(classType.GetProperty("SubManufactureId"));
            infos.Add(classType.GetProperty("LineDiscountAmount"));
            infos.Add(classType.GetProperty("FullBarcode"));
            infos.Add(classType.GetProperty("PumpServerReference"));
            infos.Add(classType.GetProperty("IsItemInFuelDepartment"));
            infos.Add(classType.GetProperty("Itemtype"));
            infos.Add(classType.GetProperty("PumpMode"));
            infos.Add(classType.GetProperty("SalesPersonId"));
            infos.Add(classType.GetProperty("AverageCostTillItem"));
            infos.Add(classType.GetProperty("AverageCostItem"));
            infos.Add(classType.GetProperty("PromoDiscount"));
            infos.Add(classType.GetProperty("PromoexternalID"));
            infos.Add(classType.GetProperty("AverageCostItemPrice"));
            infos.Add(classType.GetProperty("TotalSavings"));
            infos.Add(classType.GetProperty("EntryMethodDiscount"));
            infos.Add(classType.GetProperty("EntryMethodTillItem"));
            infos.Add(classType.GetProperty("ItemHQPrice"));
            infos.Add(classType.GetProperty("PriceDifference"));
            infos.Add(classType.GetProperty("SVCFunction"));
            infos.Add(classType.GetProperty("AccountNum"));
            infos.Add(classType.GetProperty("AccountNumOld"));
            infos.Add(classType.GetProperty("TransApprovalNum"));
            infos.Add(classType.GetProperty("ReferenceNum"));
            infos.Add(classType.GetProperty("OlaSessionId"));
            infos.Add(classType.GetProperty("ItemDiscountPerUnitofMeasure"));
            infos.Add(classType.GetProperty("FuelFlowStarted"));
            infos.Add(classType.GetProperty("FuelFlowEnded"));
            infos.Add(classType.GetProperty("PriceOverrideReasoncode"));
            infos.Add(classType.GetProperty("ComboID"));
            infos.Add(classType.GetProperty("ComboDiscount"));
            infos.Add(classType.GetProperty("ComboexternalID"));
            infos.Add(classType.GetProperty("AccountCompanyName"));
            infos.Add(classType.GetProperty("POSSequence"));
            infos.Add(classType.GetProperty("TotalAmountWithoutLoyalty"));
            return infos;
        }
        
        /// <summary>
        /// Same list as PropertyInformation, built afresh by it, so the two stay identical unless
        /// this body changes.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }
    }
}
