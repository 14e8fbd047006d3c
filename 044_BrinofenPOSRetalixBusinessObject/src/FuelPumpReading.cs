/*
 * Turns one fuel pump reading record from a Retalix batch into a business object and then into
 * sales lines. RecordHandler builds a FuelPumpReading through the record constructor, which reads
 * 37 fields at the positions in FuelPumpReadingIndex, derives a transaction date and a numeric
 * transaction ID, and registers the object as a key in the batch's TranslatedData with an empty
 * line list. ToSalesMain turns the stored volumes and amounts into one header line plus one FUEL
 * line for each non-zero opening meter, test, adjustment or variance volume, or returns null when
 * there is none. The other members are data-object plumbing sharing one rule: every property
 * setter that sees a real change raises PropertyChanged and drops the cached Items dictionary,
 * whose keys are also the ones the dictionary constructor reads and the names PropertyInformation
 * reflects.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.Common.Data;
using Brinofen.POS.Retalix;
using Brinofen.POS.Retalix.BusinessObjects;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;

namespace Brinofen.POS.Retalix.BusinessObjects
{
    /// <summary>
    /// An object representation of the FUELPUMPREADING table
    /// </summary>
    [Serializable]
    public class FuelPumpReading : RetalixLineBase, IRetalixHeader, IRetalixLine
    {
        #region Class members

        /// <summary>
        /// Each backing field carries DebuggerBrowsable(Never) so debugger variable windows show
        /// only the public property and not a second copy of the value; the attribute has no effect
        /// at run time. The shift value also forms the first two-digit part after the record type
        /// number in _transactionID.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _shiftControlID;

        /// <summary>
        /// Passed in two argument positions of every SalesMain line that ToSalesMain builds, and
        /// forms the middle two-digit part of _transactionID.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _pumpID;

        /// <summary>
        /// Only feeds the last two digits of _transactionID; ToSalesMain does not pass the grade to
        /// any SalesMain line.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _grade;

        /// <summary>
        /// A non-zero value is what makes ToSalesMain emit the MeterReading FUEL line, which
        /// carries this volume together with _openMeterAmount.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _openMeterVolume;

        /// <summary>
        /// Exposed through its property and Items; ToSalesMain emits lines for the opening, test,
        /// adjustment and variance volumes only, so this value does not reach any SalesMain line.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _closeMeterVolume;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _salesVolume;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _driveOffVolume;

        /// <summary>
        /// A non-zero value makes ToSalesMain emit the PumpTest line with _testAmount beside it.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _testVolume;

        /// <summary>
        /// A non-zero value makes ToSalesMain emit the MeterAdjustment line with
        /// _meterAdjustmentAmount beside it.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _meterAdjustmentVolume;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _calculateSalesVolume;

        /// <summary>
        /// A non-zero value, negative ones included, makes ToSalesMain emit the MeterVariance line
        /// with _varianceAmount beside it.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _varianceVolume;

        /// <summary>
        /// Amounts are decimal while volumes are double. ToSalesMain passes each amount next to its
        /// volume, but only the volume is tested, so a non-zero amount with a zero volume produces
        /// no line.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _openMeterAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _closeMeterAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _salesAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _driveOffAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _testAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _meterAdjustmentAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _calculateSalesAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _varianceAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _itemCode;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _discountAmount;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _mANUALOPENVOLUME;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _mANUALCLOSEVOLUME;

        /// <summary>
        /// String fields get string.Empty from the record constructor but null from the dictionary
        /// constructor and from Empty, so code reading them needs to handle both an empty and a
        /// null value.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _closeQtyUpdated;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _closeValUpdated;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _adjustmentReason;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _itemCodeEx;

        /// <summary>
        /// Joined with _readingTime by one space and parsed in the record constructor to give
        /// _transactionDate. Changing either string afterwards does not recompute the date.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _readingdate;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _readingTime;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _openReadingType;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _closeReadingType;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _oWNUSEQTY;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _oWNUSEVAL;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _cALIBRATIONQTY;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _cALIBRATIONVAL;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _hOSEID;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _totalSalesWeight;

        /// <summary>
        /// Set once in the record constructor and then used as the date on every SalesMain line;
        /// the batch date is passed separately as the last argument of each line.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private DateTime _transactionDate;

        /// <summary>
        /// Built on first read of Items and reset to null by each setter that sees a change, so the
        /// next read rebuilds it from the current fields. Constructors write fields directly
        /// without clearing it; it is still null at that point, so the first Items read reflects
        /// their values.
        /// </summary>
        private Dictionary<string, object> _items;

        #endregion

        #region Auto-Generated Class Properties
	
        /// <summary>
        /// Always returns the Unknown TypeStatus for pump transactions.
        /// </summary>
        public TicketTypeStatus TypeStatus
        {
            get
            {
                // The same value for every reading; it does not depend on any field.
                return TicketTypeStatus.Unknown;
            }
        }

        /// <summary>
        /// Returns the Masterquantity
        /// </summary>
        public double MasterQuantity
        {
            get
            {
                // Reads _masterQuantity, which no code in this class reassigns after its
                // initializer, so it reports 1 for every reading.
                return _masterQuantity;
            }
        }

        #endregion

        /// <summary>
        /// Handles one record of the batch: builds the reading, then adds it as a new key of
        /// data.TranslatedData with an empty child list and returns true, or returns false when an
        /// equal key is already present. What counts as equal comes from the key type's Equals and
        /// GetHashCode, which this class does not override.
        /// </summary>
        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            // All parsing happens in the constructor, so a reading date and time that do not match
            // the configured format throw from here before TranslatedData is touched.
            FuelPumpReading trans = new FuelPumpReading(record);

            // On a duplicate the freshly built object is dropped and the existing entry, with
            // whatever lines it holds, is left unchanged.
            if (data.TranslatedData.ContainsKey(trans))
            {
                return false;
            }

            // The empty list is the slot for IRetalixLine children of this key; nothing in this
            // class adds to it.
            data.TranslatedData.Add(trans, new List<IRetalixLine>());

            return true;
        }

        /// <summary>
        /// Initial value 1; it is the only field of this class with an initializer, so the default
        /// constructor leaves every other field at its type default.
        /// </summary>
        private double _masterQuantity = 1;

        #region Constructors
        /// <summary>
        /// Constructs and populates the object from a retalix record
        /// </summary>
        /// <param name="record">The retalix record containing the needed data</param>
        public FuelPumpReading(RetalixRecordInfo record)
            : base(record)
        {
            //Set Values
            record.GetFieldValue((int)FuelPumpReadingIndex.ShiftControlID, out _shiftControlID, 0);
            // Each call reads the field at the position named in FuelPumpReadingIndex, cast to
            // int, into the out parameter, with a default of the field's own type as the third
            // argument: zero for numbers and string.Empty for strings, unlike the MinValue and
            // null used by the dictionary constructor and Empty.
            record.GetFieldValue((int)FuelPumpReadingIndex.PumpID, out _pumpID, 0);
            record.GetFieldValue((int)FuelPumpReadingIndex.Grade, out _grade, 0);
            record.GetFieldValue((int)FuelPumpReadingIndex.OpenMeterVolume, out _openMeterVolume, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.CloseMeterVolume, out _closeMeterVolume, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.SalesVolume, out _salesVolume, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.DriveOffVolume, out _driveOffVolume, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.TestVolume, out _testVolume, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.MeterAdjustmentVolume, out _meterAdjustmentVolume, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.CalculateSalesVolume, out _calculateSalesVolume, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.VarianceVolume, out _varianceVolume, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.OpenMeterAmount, out _openMeterAmount, decimal.Zero);
            record.GetFieldValue((int)FuelPumpReadingIndex.CloseMeterAmount, out _closeMeterAmount, decimal.Zero);
            record.GetFieldValue((int)FuelPumpReadingIndex.SalesAmount, out _salesAmount, decimal.Zero);
            record.GetFieldValue((int)FuelPumpReadingIndex.DriveOffAmount, out _driveOffAmount, decimal.Zero);
            record.GetFieldValue((int)FuelPumpReadingIndex.TestAmount, out _testAmount, decimal.Zero);
            record.GetFieldValue((int)FuelPumpReadingIndex.MeterAdjustmentAmount, out _meterAdjustmentAmount, decimal.Zero);
            record.GetFieldValue((int)FuelPumpReadingIndex.CalculateSalesAmount, out _calculateSalesAmount, decimal.Zero);
            record.GetFieldValue((int)FuelPumpReadingIndex.VarianceAmount, out _varianceAmount, decimal.Zero);
            record.GetFieldValue((int)FuelPumpReadingIndex.ItemCode, out _itemCode, 0);
            record.GetFieldValue((int)FuelPumpReadingIndex.DiscountAmount, out _discountAmount, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.MANUALOPENVOLUME, out _mANUALOPENVOLUME, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.MANUALCLOSEVOLUME, out _mANUALCLOSEVOLUME, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.CloseQtyUpdated, out _closeQtyUpdated, string.Empty);
            record.GetFieldValue((int)FuelPumpReadingIndex.CloseValUpdated, out _closeValUpdated, string.Empty);
            record.GetFieldValue((int)FuelPumpReadingIndex.AdjustmentReason, out _adjustmentReason, string.Empty);
            record.GetFieldValue((int)FuelPumpReadingIndex.ItemCodeEx, out _itemCodeEx, string.Empty);
            record.GetFieldValue((int)FuelPumpReadingIndex.Readingdate, out _readingdate, string.Empty);
            record.GetFieldValue((int)FuelPumpReadingIndex.ReadingTime, out _readingTime, string.Empty);
            record.GetFieldValue((int)FuelPumpReadingIndex.OpenReadingType, out _openReadingType, string.Empty);
            record.GetFieldValue((int)FuelPumpReadingIndex.CloseReadingType, out _closeReadingType, string.Empty);
            record.GetFieldValue((int)FuelPumpReadingIndex.OWNUSEQTY, out _oWNUSEQTY, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.OWNUSEVAL, out _oWNUSEVAL, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.CALIBRATIONQTY, out _cALIBRATIONQTY, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.CALIBRATIONVAL, out _cALIBRATIONVAL, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.HOSEID, out _hOSEID, 0d);
            record.GetFieldValue((int)FuelPumpReadingIndex.TotalSalesWeight, out _totalSalesWeight, 0d);

            // Both parts must be non-empty. If either is missing, the reading is dated by its
            // batch, so a row with a date but an empty time takes the batch date and not its own
            // date.
            if (!String.IsNullOrEmpty(_readingdate) && !String.IsNullOrEmpty(_readingTime))
            {
                // ParseExact with a null provider uses the current culture for any
                // culture-sensitive parts of the configured format, and throws FormatException
                // when the joined text does not match that format exactly, which aborts the
                // constructor and so RecordHandler.
                _transactionDate = DateTime.ParseExact(String.Format("{0} {1}", _readingdate, _readingTime), RetalixConfiguration.RetalixDateTimeFormat, null);
            }
            else
            {
                // _recordInfo is inherited from the base class; its BatchDate is also passed as
                // the last argument of every SalesMain line.
                _transactionDate = _recordInfo.BatchDate;
            }
            // Built from the record type alone, without shift, pump or grade, so it cannot tell
            // two readings of one record type apart; the _transactionID below does.
            this._uniqueID = record.RecordType.ToString();
            // The ID concatenates the record type number with shift, pump and grade, each padded
            // to two digits. Record type 12, shift 3, pump 7 and grade 2 give "12030702", parsed
            // as 12030702. A part above 99 takes more than two digits, so the positions no longer
            // line up.
            _transactionID = Int64.Parse(String.Format("{0}{1:00}{2:00}{3:00}", _recordInfo.RecordTypeNumber, _shiftControlID, _pumpID, _grade).Trim());
        }

        #endregion

        #region SmbTranslator Ebs Data Methods

        /// <summary>
        /// This Method returns a SalesMainList with a header SalesMain and one FUEL SalesMain for each
        /// non-zero meter reading, pump test, meter adjustment and variance volume.
        /// Returns null when none of these volumes is set.
        /// </summary>
        public SalesMainList ToSalesMain()
        {
            // The header goes in first and is always item 0. If no FUEL line follows, the whole
            // list is discarded and null is returned, so callers test for null rather than for a
            // list of one item.
            SalesMainList ebsSalesMains = new SalesMainList();
            // Set by any of the four volume tests below; it is the only thing deciding between
            // returning the list and returning null.
            bool foundValue = false;

            // The header line puts the transaction ID, pump ID, transaction date and batch date in
            // the same argument positions as the FUEL lines, with string.Empty where a FUEL line
            // has its reading type and zeros where it has volume and amount.
            ebsSalesMains.Add(new SalesMain(null, "H", _transactionID, string.Empty, null,
                                                    _pumpID, _transactionDate, 0, 0,
                                                    0, string.Empty, string.Empty, 0,
                                                    _pumpID, string.Empty, 0, 0,
                                                    0, 0, string.Empty, null, string.Empty, _transactionID,
                                                    0, null, _recordInfo.BatchDate));

            // Exact comparison with zero: any non-zero double, even 0.001, produces a line, and
            // NaN also does because NaN != 0 is true; negative zero compares equal to zero and is
            // skipped.
            if (_openMeterVolume != 0)
            {
                foundValue = true;
                // The reading type text comes from the enum's ToString, here MeterReading. Only
                // the opening meter volume and amount are sent; the closing meter values are not
                // part of any line.
                ebsSalesMains.Add( new SalesMain(null, "FUEL", _transactionID,FuelPumpReadingType.MeterReading.ToString(),
                                                        null, _pumpID, _transactionDate,
                                                        _openMeterVolume, _openMeterAmount,
                                                        0, string.Empty, string.Empty, 0, _pumpID,
                                                        string.Empty, 0, 0, 0, 0, string.Empty, null,
                                                        string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
            }
            // Tests run in a fixed order, so lines always appear as MeterReading, PumpTest,
            // MeterAdjustment, MeterVariance, each present only when its volume is non-zero.
            if (_testVolume != 0)
            {
                foundValue = true;
                ebsSalesMains.Add(new SalesMain(null, "FUEL", _transactionID, FuelPumpReadingType.PumpTest.ToString(),
                                                      null, _pumpID, _transactionDate,
                                                      _testVolume,
                                                      _testAmount, 0, string.Empty, string.Empty,
                                                      0, _pumpID, string.Empty, 0,
                                                       0, 0, 0, string.Empty, null,
                                                       string.Empty, _transactionID, 0, null, _recordInfo.BatchDate));
            }
            // A negative adjustment volume passes the test and is sent with its sign unchanged,
            // together with _meterAdjustmentAmount.
            if (_meterAdjustmentVolume != 0)
            {
                foundValue = true;
                ebsSalesMains.Add(new SalesMain(null, "FUEL", _transactionID, FuelPumpReadingType.MeterAdjustment.ToString(),
                                                        null, _pumpID, _transactionDate,
                                                        _meterAdjustmentVolume, _meterAdjustmentAmount, 0,
                                                        string.Empty, string.Empty, 0, _pumpID, string.Empty,
                                                        0, 0, 0, 0, string.Empty, null, string.Empty, _transactionID,
                                                        0, null, _recordInfo.BatchDate));
            }
            // Example: opening volume 1500, test 0, adjustment 0, variance -2.5 gives three items:
            // the header, a MeterReading line with 1500 and a MeterVariance line with -2.5 and its
            // amount.
            if (_varianceVolume != 0)
            {
                foundValue = true;
                ebsSalesMains.Add(new SalesMain(null, "FUEL", _transactionID, FuelPumpReadingType.MeterVariance.ToString(),
                                                        null, _pumpID, _transactionDate,
                                                        _varianceVolume, _varianceAmount, 0,
                                                        string.Empty, string.Empty, 0, _pumpID, string.Empty,
                                                        0, 0, 0, 0, string.Empty, null, string.Empty, _transactionID,
                                                        0, null, _recordInfo.BatchDate));
            }

            // Reached with foundValue still false only when all four volumes equal zero; the
            // header line built above is then not returned.
            if (!foundValue)
            {
                return null;
            }

            return ebsSalesMains;
        }

        #endregion

        #region Class Properties

        /// <summary>
        /// The ID of the starting shift
        /// </summary>
        public virtual int ShiftControlID
        {
            get
            {
                return _shiftControlID;
            }
            set
            {
                // For a value type such as int, comparing with null is always false, so this
                // condition reduces to !_shiftControlID.Equals(value): assigning the current value
                // raises no event and keeps the Items cache. The same reduction applies to every
                // numeric and DateTime setter below.
                if ((_shiftControlID == null && value != null) ||
                    (((value != null) && (!_shiftControlID.Equals(value))) ||
                    (value == null && _shiftControlID != null)))
                {
                    _shiftControlID = value;
                    // Because _items is cleared only after OnPropertyChanged returns, anything
                    // that reads Items while that call runs still gets the dictionary built before
                    // the change.
                    OnPropertyChanged("ShiftControlID");
                    _items = null;
                }
            }
        }
        public virtual int PumpID
        {
            get
            {
                return _pumpID;
            }
            set
            {
                // Changing PumpID, ShiftControlID or Grade after construction does not recompute
                // _transactionID, which keeps the value built from the numbers read at
                // construction.
                if ((_pumpID == null && value != null) ||
                    (((value != null) && (!_pumpID.Equals(value))) ||
                    (value == null && _pumpID != null)))
                {
                    _pumpID = value;
                    OnPropertyChanged("PumpID");
                    _items = null;
                }
            }
        }
        public virtual int Grade
        {
            get
            {
                return _grade;
            }
            set
            {
                if ((_grade == null && value != null) ||
                    (((value != null) && (!_grade.Equals(value))) ||
                    (value == null && _grade != null)))
                {
                    _grade = value;
                    OnPropertyChanged("Grade");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Open meter volume of the Pump
        /// </summary>
        public virtual double OpenMeterVolume
        {
            get
            {
                return _openMeterVolume;
            }
            set
            {
                // double.Equals treats NaN as equal to NaN, unlike ==, so assigning NaN twice
                // raises one event; 0.0 and -0.0 are also equal, so switching between them raises
                // none and keeps the stored sign.
                if ((_openMeterVolume == null && value != null) ||
                    (((value != null) && (!_openMeterVolume.Equals(value))) ||
                    (value == null && _openMeterVolume != null)))
                {
                    _openMeterVolume = value;
                    OnPropertyChanged("OpenMeterVolume");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Close meter volume of the Pump
        /// </summary>
        public virtual double CloseMeterVolume
        {
            get
            {
                return _closeMeterVolume;
            }
            set
            {
                if ((_closeMeterVolume == null && value != null) ||
                    (((value != null) && (!_closeMeterVolume.Equals(value))) ||
                    (value == null && _closeMeterVolume != null)))
                {
                    _closeMeterVolume = value;
                    OnPropertyChanged("CloseMeterVolume");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Sales volume of the Pump
        /// </summary>
        public virtual double SalesVolume
        {
            get
            {
                return _salesVolume;
            }
            set
            {
                // Same rule as the other double setters: only a value for which double.Equals
                // returns false is stored and announced.
                if ((_salesVolume == null && value != null) ||
                    (((value != null) && (!_salesVolume.Equals(value))) ||
                    (value == null && _salesVolume != null)))
                {
                    _salesVolume = value;
                    OnPropertyChanged("SalesVolume");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Drive off volume of the Pump
        /// </summary>
        public virtual double DriveOffVolume
        {
            get
            {
                return _driveOffVolume;
            }
            set
            {
                if ((_driveOffVolume == null && value != null) ||
                    (((value != null) && (!_driveOffVolume.Equals(value))) ||
                    (value == null && _driveOffVolume != null)))
                {
                    _driveOffVolume = value;
                    OnPropertyChanged("DriveOffVolume");
                    _items = null;
                }
            }
        }
        public virtual double TestVolume
        {
            get
            {
                return _testVolume;
            }
            set
            {
                // ToSalesMain reads the field on every call, so changing TestVolume between 0 and
                // non-zero decides whether the next result contains a PumpTest line, or whether it
                // is null when no other volume is set.
                if ((_testVolume == null && value != null) ||
                    (((value != null) && (!_testVolume.Equals(value))) ||
                    (value == null && _testVolume != null)))
                {
                    _testVolume = value;
                    OnPropertyChanged("TestVolume");
                    _items = null;
                }
            }
        }
        public virtual double MeterAdjustmentVolume
        {
            get
            {
                return _meterAdjustmentVolume;
            }
            set
            {
                // As with TestVolume, the setter directly controls whether ToSalesMain emits the
                // MeterAdjustment line on its next call.
                if ((_meterAdjustmentVolume == null && value != null) ||
                    (((value != null) && (!_meterAdjustmentVolume.Equals(value))) ||
                    (value == null && _meterAdjustmentVolume != null)))
                {
                    _meterAdjustmentVolume = value;
                    OnPropertyChanged("MeterAdjustmentVolume");
                    _items = null;
                }
            }
        }
        public virtual double CalculateSalesVolume
        {
            get
            {
                return _calculateSalesVolume;
            }
            set
            {
                if ((_calculateSalesVolume == null && value != null) ||
                    (((value != null) && (!_calculateSalesVolume.Equals(value))) ||
                    (value == null && _calculateSalesVolume != null)))
                {
                    _calculateSalesVolume = value;
                    OnPropertyChanged("CalculateSalesVolume");
                    _items = null;
                }
            }
        }
        public virtual double VarianceVolume
        {
            get
            {
                return _varianceVolume;
            }
            set
            {
                // Setting VarianceVolume to zero removes the MeterVariance line from the next
                // ToSalesMain result; a negative value keeps it.
                if ((_varianceVolume == null && value != null) ||
                    (((value != null) && (!_varianceVolume.Equals(value))) ||
                    (value == null && _varianceVolume != null)))
                {
                    _varianceVolume = value;
                    OnPropertyChanged("VarianceVolume");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Open meter amount of the Pump
        /// </summary>
        public virtual decimal OpenMeterAmount
        {
            get
            {
                return _openMeterAmount;
            }
            set
            {
                // decimal.Equals compares numeric value, so 1.0m and 1.00m count as equal:
                // assigning one over the other raises no event and leaves the old scale stored in
                // the field.
                if ((_openMeterAmount == null && value != null) ||
                    (((value != null) && (!_openMeterAmount.Equals(value))) ||
                    (value == null && _openMeterAmount != null)))
                {
                    _openMeterAmount = value;
                    OnPropertyChanged("OpenMeterAmount");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Close meter amount of the Pump
        /// </summary>
        public virtual decimal CloseMeterAmount
        {
            get
            {
                return _closeMeterAmount;
            }
            set
            {
                if ((_closeMeterAmount == null && value != null) ||
                    (((value != null) && (!_closeMeterAmount.Equals(value))) ||
                    (value == null && _closeMeterAmount != null)))
                {
                    _closeMeterAmount = value;
                    OnPropertyChanged("CloseMeterAmount");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Sales amount of the Pump
        /// </summary>
        public virtual decimal SalesAmount
        {
            get
            {
                return _salesAmount;
            }
            set
            {
                if ((_salesAmount == null && value != null) ||
                    (((value != null) && (!_salesAmount.Equals(value))) ||
                    (value == null && _salesAmount != null)))
                {
                    _salesAmount = value;
                    OnPropertyChanged("SalesAmount");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Drive off amount of the Pump
        /// </summary>
        public virtual decimal DriveOffAmount
        {
            get
            {
                return _driveOffAmount;
            }
            set
            {
                if ((_driveOffAmount == null && value != null) ||
                    (((value != null) && (!_driveOffAmount.Equals(value))) ||
                    (value == null && _driveOffAmount != null)))
                {
                    _driveOffAmount = value;
                    OnPropertyChanged("DriveOffAmount");
                    _items = null;
                }
            }
        }
        public virtual decimal TestAmount
        {
            get
            {
                return _testAmount;
            }
            set
            {
                if ((_testAmount == null && value != null) ||
                    (((value != null) && (!_testAmount.Equals(value))) ||
                    (value == null && _testAmount != null)))
                {
                    _testAmount = value;
                    OnPropertyChanged("TestAmount");
                    _items = null;
                }
            }
        }
        public virtual decimal MeterAdjustmentAmount
        {
            get
            {
                return _meterAdjustmentAmount;
            }
            set
            {
                if ((_meterAdjustmentAmount == null && value != null) ||
                    (((value != null) && (!_meterAdjustmentAmount.Equals(value))) ||
                    (value == null && _meterAdjustmentAmount != null)))
                {
                    _meterAdjustmentAmount = value;
                    OnPropertyChanged("MeterAdjustmentAmount");
                    _items = null;
                }
            }
        }
        public virtual decimal CalculateSalesAmount
        {
            get
            {
                return _calculateSalesAmount;
            }
            set
            {
                if ((_calculateSalesAmount == null && value != null) ||
                    (((value != null) && (!_calculateSalesAmount.Equals(value))) ||
                    (value == null && _calculateSalesAmount != null)))
                {
                    _calculateSalesAmount = value;
                    OnPropertyChanged("CalculateSalesAmount");
                    _items = null;
                }
            }
        }
        public virtual decimal VarianceAmount
        {
            get
            {
                return _varianceAmount;
            }
            set
            {
                if ((_varianceAmount == null && value != null) ||
                    (((value != null) && (!_varianceAmount.Equals(value))) ||
                    (value == null && _varianceAmount != null)))
                {
                    _varianceAmount = value;
                    OnPropertyChanged("VarianceAmount");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// !!!!!!!!Don't Use ItemCodeEx is the correct field to use!!!!!!
        /// </summary>
        public virtual int ItemCode
        {
            get
            {
                return _itemCode;
            }
            set
            {
                if ((_itemCode == null && value != null) ||
                    (((value != null) && (!_itemCode.Equals(value))) ||
                    (value == null && _itemCode != null)))
                {
                    _itemCode = value;
                    OnPropertyChanged("ItemCode");
                    _items = null;
                }
            }
        }
        public virtual double DiscountAmount
        {
            get
            {
                return _discountAmount;
            }
            set
            {
                if ((_discountAmount == null && value != null) ||
                    (((value != null) && (!_discountAmount.Equals(value))) ||
                    (value == null && _discountAmount != null)))
                {
                    _discountAmount = value;
                    OnPropertyChanged("DiscountAmount");
                    _items = null;
                }
            }
        }
        public virtual double MANUALOPENVOLUME
        {
            get
            {
                return _mANUALOPENVOLUME;
            }
            set
            {
                if ((_mANUALOPENVOLUME == null && value != null) ||
                    (((value != null) && (!_mANUALOPENVOLUME.Equals(value))) ||
                    (value == null && _mANUALOPENVOLUME != null)))
                {
                    _mANUALOPENVOLUME = value;
                    OnPropertyChanged("MANUALOPENVOLUME");
                    _items = null;
                }
            }
        }
        public virtual double MANUALCLOSEVOLUME
        {
            get
            {
                return _mANUALCLOSEVOLUME;
            }
            set
            {
                if ((_mANUALCLOSEVOLUME == null && value != null) ||
                    (((value != null) && (!_mANUALCLOSEVOLUME.Equals(value))) ||
                    (value == null && _mANUALCLOSEVOLUME != null)))
                {
                    _mANUALCLOSEVOLUME = value;
                    OnPropertyChanged("MANUALCLOSEVOLUME");
                    _items = null;
                }
            }
        }
        public virtual string CloseQtyUpdated
        {
            get
            {
                return _closeQtyUpdated;
            }
            set
            {
                // For strings every part of the test matters: null to text, text to different text
                // and text to null each count as a change, while null to null does not.
                // string.Equals here is ordinal and case-sensitive, so "a" to "A" is a change.
                if ((_closeQtyUpdated == null && value != null) ||
                    (((value != null) && (!_closeQtyUpdated.Equals(value))) ||
                    (value == null && _closeQtyUpdated != null)))
                {
                    _closeQtyUpdated = value;
                    OnPropertyChanged("CloseQtyUpdated");
                    _items = null;
                }
            }
        }
        public virtual string CloseValUpdated
        {
            get
            {
                return _closeValUpdated;
            }
            set
            {
                if ((_closeValUpdated == null && value != null) ||
                    (((value != null) && (!_closeValUpdated.Equals(value))) ||
                    (value == null && _closeValUpdated != null)))
                {
                    _closeValUpdated = value;
                    OnPropertyChanged("CloseValUpdated");
                    _items = null;
                }
            }
        }
        public virtual string AdjustmentReason
        {
            get
            {
                return _adjustmentReason;
            }
            set
            {
                if ((_adjustmentReason == null && value != null) ||
                    (((value != null) && (!_adjustmentReason.Equals(value))) ||
                    (value == null && _adjustmentReason != null)))
                {
                    _adjustmentReason = value;
                    OnPropertyChanged("AdjustmentReason");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Used with the Fuel Grades
        /// </summary>
        public virtual string ItemCodeEx
        {
            get
            {
                return _itemCodeEx;
            }
            set
            {
                if ((_itemCodeEx == null && value != null) ||
                    (((value != null) && (!_itemCodeEx.Equals(value))) ||
                    (value == null && _itemCodeEx != null)))
                {
                    _itemCodeEx = value;
                    OnPropertyChanged("ItemCodeEx");
                    _items = null;
                }
            }
        }
        public virtual string Readingdate
        {
            get
            {
                return _readingdate;
            }
            set
            {
                // Setting Readingdate or ReadingTime only stores text and clears the cache;
                // TransactionDate keeps the value parsed at construction until TransactionDate
                // itself is set.
                if ((_readingdate == null && value != null) ||
                    (((value != null) && (!_readingdate.Equals(value))) ||
                    (value == null && _readingdate != null)))
                {
                    _readingdate = value;
                    OnPropertyChanged("Readingdate");
                    _items = null;
                }
            }
        }
        public virtual string ReadingTime
        {
            get
            {
                return _readingTime;
            }
            set
            {
                if ((_readingTime == null && value != null) ||
                    (((value != null) && (!_readingTime.Equals(value))) ||
                    (value == null && _readingTime != null)))
                {
                    _readingTime = value;
                    OnPropertyChanged("ReadingTime");
                    _items = null;
                }
            }
        }
        public virtual string OpenReadingType
        {
            get
            {
                return _openReadingType;
            }
            set
            {
                if ((_openReadingType == null && value != null) ||
                    (((value != null) && (!_openReadingType.Equals(value))) ||
                    (value == null && _openReadingType != null)))
                {
                    _openReadingType = value;
                    OnPropertyChanged("OpenReadingType");
                    _items = null;
                }
            }
        }
        public virtual string CloseReadingType
        {
            get
            {
                return _closeReadingType;
            }
            set
            {
                if ((_closeReadingType == null && value != null) ||
                    (((value != null) && (!_closeReadingType.Equals(value))) ||
                    (value == null && _closeReadingType != null)))
                {
                    _closeReadingType = value;
                    OnPropertyChanged("CloseReadingType");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Own Use Quantity
        /// </summary>
        public virtual double OWNUSEQTY
        {
            get
            {
                return _oWNUSEQTY;
            }
            set
            {
                if ((_oWNUSEQTY == null && value != null) ||
                    (((value != null) && (!_oWNUSEQTY.Equals(value))) ||
                    (value == null && _oWNUSEQTY != null)))
                {
                    _oWNUSEQTY = value;
                    OnPropertyChanged("OWNUSEQTY");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Own Use Value
        /// </summary>
        public virtual double OWNUSEVAL
        {
            get
            {
                return _oWNUSEVAL;
            }
            set
            {
                if ((_oWNUSEVAL == null && value != null) ||
                    (((value != null) && (!_oWNUSEVAL.Equals(value))) ||
                    (value == null && _oWNUSEVAL != null)))
                {
                    _oWNUSEVAL = value;
                    OnPropertyChanged("OWNUSEVAL");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Calibration Quantity
        /// </summary>
        public virtual double CALIBRATIONQTY
        {
            get
            {
                return _cALIBRATIONQTY;
            }
            set
            {
                if ((_cALIBRATIONQTY == null && value != null) ||
                    (((value != null) && (!_cALIBRATIONQTY.Equals(value))) ||
                    (value == null && _cALIBRATIONQTY != null)))
                {
                    _cALIBRATIONQTY = value;
                    OnPropertyChanged("CALIBRATIONQTY");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Calibration Value
        /// </summary>
        public virtual double CALIBRATIONVAL
        {
            get
            {
                return _cALIBRATIONVAL;
            }
            set
            {
                if ((_cALIBRATIONVAL == null && value != null) ||
                    (((value != null) && (!_cALIBRATIONVAL.Equals(value))) ||
                    (value == null && _cALIBRATIONVAL != null)))
                {
                    _cALIBRATIONVAL = value;
                    OnPropertyChanged("CALIBRATIONVAL");
                    _items = null;
                }
            }
        }
        public virtual double HOSEID
        {
            get
            {
                return _hOSEID;
            }
            set
            {
                if ((_hOSEID == null && value != null) ||
                    (((value != null) && (!_hOSEID.Equals(value))) ||
                    (value == null && _hOSEID != null)))
                {
                    _hOSEID = value;
                    OnPropertyChanged("HOSEID");
                    _items = null;
                }
            }
        }
        public virtual double TotalSalesWeight
        {
            get
            {
                return _totalSalesWeight;
            }
            set
            {
                if ((_totalSalesWeight == null && value != null) ||
                    (((value != null) && (!_totalSalesWeight.Equals(value))) ||
                    (value == null && _totalSalesWeight != null)))
                {
                    _totalSalesWeight = value;
                    OnPropertyChanged("TotalSalesWeight");
                    _items = null;
                }
            }
        }

        public virtual DateTime TransactionDate
        {
            get
            {
                return _transactionDate;
            }
            set
            {
                // DateTime.Equals compares ticks and ignores Kind, so a Local and a Utc value with
                // the same ticks count as equal and the setter keeps the old Kind.
                if ((_transactionDate == null && value != null) ||
                    (((value != null) && (!_transactionDate.Equals(value))) ||
                    (value == null && _transactionDate != null)))
                {
                    _transactionDate = value;
                    OnPropertyChanged("TransactionDate");
                    _items = null;
                }
            }
        }
        
        #endregion
		
        #region Constructors

        /// <summary>
        /// Instantiates a new instance of the <see cref="FuelPumpReading">FuelPumpReading</see> class.
        /// </summary>
        public FuelPumpReading () 
            : base()
        {
        }
        
        /// <summary>
        /// Instantiates a new instance of the <see cref="FuelPumpReading">FuelPumpReading</see> class.
        /// </summary>
		/// <param name="shiftControlID"></param>
		/// <param name="pumpID"></param>
		/// <param name="grade"></param>
		/// <param name="openMeterVolume">Open meter volume of the Pump</param>
		/// <param name="closeMeterVolume">Close meter volume of the Pump</param>
		/// <param name="salesVolume">Sales volume of the Pump</param>
		/// <param name="driveOffVolume">Drive off volume of the Pump</param>
		/// <param name="testVolume"></param>
		/// <param name="meterAdjustmentVolume"></param>
		/// <param name="calculateSalesVolume"></param>
		/// <param name="varianceVolume"></param>
		/// <param name="openMeterAmount">Open meter amount of the Pump</param>
		/// <param name="closeMeterAmount">Close meter amount of the Pump</param>
		/// <param name="salesAmount">Sales amount of the Pump</param>
		/// <param name="driveOffAmount">Drive off amount of the Pump</param>
		/// <param name="testAmount"></param>
		/// <param name="meterAdjustmentAmount"></param>
		/// <param name="calculateSalesAmount"></param>
		/// <param name="varianceAmount"></param>
		/// <param name="itemCode">!!!!!!!!Don't Use ItemCodeEx is the correct field to use!!!!!!</param>
		/// <param name="discountAmount"></param>
		/// <param name="mANUALOPENVOLUME"></param>
		/// <param name="mANUALCLOSEVOLUME"></param>
		/// <param name="closeQtyUpdated"></param>
		/// <param name="closeValUpdated"></param>
		/// <param name="adjustmentReason"></param>
		/// <param name="itemCodeEx">Used with the Fuel Grades</param>
		/// <param name="readingdate"></param>
		/// <param name="readingTime"></param>
		/// <param name="openReadingType"></param>
		/// <param name="closeReadingType"></param>
		/// <param name="oWNUSEQTY">Own Use Quantity</param>
		/// <param name="oWNUSEVAL">Own Use Value</param>
		/// <param name="cALIBRATIONQTY">Calibration Quantity</param>
		/// <param name="cALIBRATIONVAL">Calibration Value</param>
		/// <param name="hOSEID"></param>
		/// <param name="totalSalesWeight"></param>
		/// <param name="transactionDate"></param>
        public FuelPumpReading (int shiftControlID, int pumpID, int grade, double openMeterVolume, double closeMeterVolume, double salesVolume, double driveOffVolume, double testVolume, double meterAdjustmentVolume, double calculateSalesVolume, double varianceVolume, decimal openMeterAmount, decimal closeMeterAmount, decimal salesAmount, decimal driveOffAmount, decimal testAmount, decimal meterAdjustmentAmount, decimal calculateSalesAmount, decimal varianceAmount, int itemCode, double discountAmount, double mANUALOPENVOLUME, double mANUALCLOSEVOLUME, string closeQtyUpdated, string closeValUpdated, string adjustmentReason, string itemCodeEx, string readingdate, string readingTime, string openReadingType, string closeReadingType, double oWNUSEQTY, double oWNUSEVAL, double cALIBRATIONQTY, double cALIBRATIONVAL, double hOSEID, double totalSalesWeight, DateTime transactionDate)
            : this()
        {
            // Fields are written directly, not through the setters, so no PropertyChanged event is
            // raised. TransactionDate is taken as given rather than parsed from readingdate and
            // readingTime, and no transaction ID is derived here.
            _shiftControlID = shiftControlID;
            _pumpID = pumpID;
            _grade = grade;
            _openMeterVolume = openMeterVolume;
            _closeMeterVolume = closeMeterVolume;
            _salesVolume = salesVolume;
            _driveOffVolume = driveOffVolume;
            _testVolume = testVolume;
            _meterAdjustmentVolume = meterAdjustmentVolume;
            _calculateSalesVolume = calculateSalesVolume;
            _varianceVolume = varianceVolume;
            _openMeterAmount = openMeterAmount;
            _closeMeterAmount = closeMeterAmount;
            _salesAmount = salesAmount;
            _driveOffAmount = driveOffAmount;
            _testAmount = testAmount;
            _meterAdjustmentAmount = meterAdjustmentAmount;
            _calculateSalesAmount = calculateSalesAmount;
            _varianceAmount = varianceAmount;
            _itemCode = itemCode;
            _discountAmount = discountAmount;
            _mANUALOPENVOLUME = mANUALOPENVOLUME;
            _mANUALCLOSEVOLUME = mANUALCLOSEVOLUME;
            _closeQtyUpdated = closeQtyUpdated;
            _closeValUpdated = closeValUpdated;
            _adjustmentReason = adjustmentReason;
            _itemCodeEx = itemCodeEx;
            _readingdate = readingdate;
            _readingTime = readingTime;
            _openReadingType = openReadingType;
            _closeReadingType = closeReadingType;
            _oWNUSEQTY = oWNUSEQTY;
            _oWNUSEVAL = oWNUSEVAL;
            _cALIBRATIONQTY = cALIBRATIONQTY;
            _cALIBRATIONVAL = cALIBRATIONVAL;
            _hOSEID = hOSEID;
            _totalSalesWeight = totalSalesWeight;
            _transactionDate = transactionDate;
        }
        
        /// <summary>
		/// Initializes a new instance of the <see cref="FuelPumpReading">FuelPumpReading</see> class using a dictionary as seed.
		/// </summary>
		/// <param name="dictionary">an idictionary to see initiallize the class members.</param>
		public FuelPumpReading (IDictionary dictionary) 
            : this()
		{
            // The third argument of each call is the same value Empty assigns to that property:
            // MinValue for every number, null for every string and MxConstants.DATETIME_NULL for
            // the date. The keys are exactly the ones Items writes, so a dictionary from Items
            // carries every key read here.
            _shiftControlID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ShiftControlID", Int32.MinValue);
            _pumpID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PumpID", Int32.MinValue);
            _grade = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Grade", Int32.MinValue);
            _openMeterVolume = DataHelper.TryGetValueFromDictionary<double>(dictionary, "OpenMeterVolume", Double.MinValue);
            _closeMeterVolume = DataHelper.TryGetValueFromDictionary<double>(dictionary, "CloseMeterVolume", Double.MinValue);
            _salesVolume = DataHelper.TryGetValueFromDictionary<double>(dictionary, "SalesVolume", Double.MinValue);
            _driveOffVolume = DataHelper.TryGetValueFromDictionary<double>(dictionary, "DriveOffVolume", Double.MinValue);
            _testVolume = DataHelper.TryGetValueFromDictionary<double>(dictionary, "TestVolume", Double.MinValue);
            _meterAdjustmentVolume = DataHelper.TryGetValueFromDictionary<double>(dictionary, "MeterAdjustmentVolume", Double.MinValue);
            _calculateSalesVolume = DataHelper.TryGetValueFromDictionary<double>(dictionary, "CalculateSalesVolume", Double.MinValue);
            _varianceVolume = DataHelper.TryGetValueFromDictionary<double>(dictionary, "VarianceVolume", Double.MinValue);
            _openMeterAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "OpenMeterAmount", Decimal.MinValue);
            _closeMeterAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "CloseMeterAmount", Decimal.MinValue);
            _salesAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "SalesAmount", Decimal.MinValue);
            _driveOffAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "DriveOffAmount", Decimal.MinValue);
            _testAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "TestAmount", Decimal.MinValue);
            _meterAdjustmentAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "MeterAdjustmentAmount", Decimal.MinValue);
            _calculateSalesAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "CalculateSalesAmount", Decimal.MinValue);
            _varianceAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "VarianceAmount", Decimal.MinValue);
            _itemCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ItemCode", Int32.MinValue);
            _discountAmount = DataHelper.TryGetValueFromDictionary<double>(dictionary, "DiscountAmount", Double.MinValue);
            _mANUALOPENVOLUME = DataHelper.TryGetValueFromDictionary<double>(dictionary, "MANUALOPENVOLUME", Double.MinValue);
            _mANUALCLOSEVOLUME = DataHelper.TryGetValueFromDictionary<double>(dictionary, "MANUALCLOSEVOLUME", Double.MinValue);
            _closeQtyUpdated = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CloseQtyUpdated", null);
            _closeValUpdated = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CloseValUpdated", null);
            _adjustmentReason = DataHelper.TryGetValueFromDictionary<string>(dictionary, "AdjustmentReason", null);
            _itemCodeEx = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ItemCodeEx", null);
            _readingdate = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Readingdate", null);
            _readingTime = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ReadingTime", null);
            _openReadingType = DataHelper.TryGetValueFromDictionary<string>(dictionary, "OpenReadingType", null);
            _closeReadingType = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CloseReadingType", null);
            _oWNUSEQTY = DataHelper.TryGetValueFromDictionary<double>(dictionary, "OWNUSEQTY", Double.MinValue);
            _oWNUSEVAL = DataHelper.TryGetValueFromDictionary<double>(dictionary, "OWNUSEVAL", Double.MinValue);
            _cALIBRATIONQTY = DataHelper.TryGetValueFromDictionary<double>(dictionary, "CALIBRATIONQTY", Double.MinValue);
            _cALIBRATIONVAL = DataHelper.TryGetValueFromDictionary<double>(dictionary, "CALIBRATIONVAL", Double.MinValue);
            _hOSEID = DataHelper.TryGetValueFromDictionary<double>(dictionary, "HOSEID", Double.MinValue);
            _totalSalesWeight = DataHelper.TryGetValueFromDictionary<double>(dictionary, "TotalSalesWeight", Double.MinValue);
            // The date uses the same MxConstants.DATETIME_NULL value that Empty assigns to
            // TransactionDate.
            _transactionDate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "TransactionDate", MxConstants.DATETIME_NULL);
		}
        #endregion
        
        #region Collection and Dictionary Methods
        /// <summary>
		/// This methods returns a dictionary containing all properties and values of the class.
		/// This method is used in contructing smart collections or exporting to Psts datasets
		/// </summary>
		/// <returns>a dictionary of all properties and values</returns>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built once and then returned as the same instance until a setter sees a change.
                // A caller that edits the returned dictionary changes what later callers see, and
                // such edits never reach the fields.
                if (_items == null)
                {

                    _items = new Dictionary<string, object>();
                            
                    // Keys are the property names, in the order PropertyInformation lists them,
                    // and all distinct, so Dictionary.Add does not throw. Values are boxed with
                    // their field types, so an int stays int and a decimal stays decimal.
                    _items.Add("ShiftControlID", _shiftControlID);
                    _items.Add("PumpID", _pumpID);
                    _items.Add("Grade", _grade);
                    _items.Add("OpenMeterVolume", _openMeterVolume);
                    _items.Add("CloseMeterVolume", _closeMeterVolume);
                    _items.Add("SalesVolume", _salesVolume);
                    _items.Add("DriveOffVolume", _driveOffVolume);
                    _items.Add("TestVolume", _testVolume);
                    _items.Add("MeterAdjustmentVolume", _meterAdjustmentVolume);
                    _items.Add("CalculateSalesVolume", _calculateSalesVolume);
                    _items.Add("VarianceVolume", _varianceVolume);
                    _items.Add("OpenMeterAmount", _openMeterAmount);
                    _items.Add("CloseMeterAmount", _closeMeterAmount);
                    _items.Add("SalesAmount", _salesAmount);
                    _items.Add("DriveOffAmount", _driveOffAmount);
                    _items.Add("TestAmount", _testAmount);
                    _items.Add("MeterAdjustmentAmount", _meterAdjustmentAmount);
                    _items.Add("CalculateSalesAmount", _calculateSalesAmount);
                    _items.Add("VarianceAmount", _varianceAmount);
                    _items.Add("ItemCode", _itemCode);
                    _items.Add("DiscountAmount", _discountAmount);
                    _items.Add("MANUALOPENVOLUME", _mANUALOPENVOLUME);
                    _items.Add("MANUALCLOSEVOLUME", _mANUALCLOSEVOLUME);
                    _items.Add("CloseQtyUpdated", _closeQtyUpdated);
                    _items.Add("CloseValUpdated", _closeValUpdated);
                    _items.Add("AdjustmentReason", _adjustmentReason);
                    _items.Add("ItemCodeEx", _itemCodeEx);
                    _items.Add("Readingdate", _readingdate);
                    _items.Add("ReadingTime", _readingTime);
                    _items.Add("OpenReadingType", _openReadingType);
                    _items.Add("CloseReadingType", _closeReadingType);
                    _items.Add("OWNUSEQTY", _oWNUSEQTY);
                    _items.Add("OWNUSEVAL", _oWNUSEVAL);
                    _items.Add("CALIBRATIONQTY", _cALIBRATIONQTY);
                    _items.Add("CALIBRATIONVAL", _cALIBRATIONVAL);
                    _items.Add("HOSEID", _hOSEID);
                    _items.Add("TotalSalesWeight", _totalSalesWeight);
                    // TransactionDate is added as stored, so a reading built by the record
                    // constructor shows either the parsed reading time or the batch date here.
                    _items.Add("TransactionDate", _transactionDate);
                }
                return _items;
            }
        }   
        #endregion

        #region Defaults
        
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private static FuelPumpReading _empty;

        /// <summary>
        /// Instantiates an empty class.
        /// </summary>
        public static FuelPumpReading Empty
        {
            get
            {
                // Created on first use and shared: every later call returns the same mutable
                // object, so a change made through one reference is seen by every later caller of
                // Empty.
                if (_empty == null)
                {
                    // Values are assigned through the setters, so each numeric change from the
                    // default zero raises PropertyChanged on the new object. The null string
                    // assignments do nothing, because the default constructor left those fields
                    // null and null to null is not a change.
                    _empty = new FuelPumpReading();
                            _empty.ShiftControlID = Int32.MinValue;
                            _empty.PumpID = Int32.MinValue;
                            _empty.Grade = Int32.MinValue;
                            _empty.OpenMeterVolume = Double.MinValue;
                            _empty.CloseMeterVolume = Double.MinValue;
                            _empty.SalesVolume = Double.MinValue;
                            _empty.DriveOffVolume = Double.MinValue;
                            _empty.TestVolume = Double.MinValue;
                            _empty.MeterAdjustmentVolume = Double.MinValue;
                            _empty.CalculateSalesVolume = Double.MinValue;
                            _empty.VarianceVolume = Double.MinValue;
                            _empty.OpenMeterAmount = Decimal.MinValue;
                            _empty.CloseMeterAmount = Decimal.MinValue;
                            _empty.SalesAmount = Decimal.MinValue;
                            _empty.DriveOffAmount = Decimal.MinValue;
                            _empty.TestAmount = Decimal.MinValue;
                            _empty.MeterAdjustmentAmount = Decimal.MinValue;
                            _empty.CalculateSalesAmount = Decimal.MinValue;
                            _empty.VarianceAmount = Decimal.MinValue;
                            _empty.ItemCode = Int32.MinValue;
                            _empty.DiscountAmount = Double.MinValue;
                            _empty.MANUALOPENVOLUME = Double.MinValue;
                            _empty.MANUALCLOSEVOLUME = Double.MinValue;
                            _empty.CloseQtyUpdated = null;
                            _empty.CloseValUpdated = null;
                            _empty.AdjustmentReason = null;
                            _empty.ItemCodeEx = null;
                            _empty.Readingdate = null;
                            _empty.ReadingTime = null;
                            _empty.OpenReadingType = null;
                            _empty.CloseReadingType = null;
                            _empty.OWNUSEQTY = Double.MinValue;
                            _empty.OWNUSEVAL = Double.MinValue;
                            _empty.CALIBRATIONQTY = Double.MinValue;
                            _empty.CALIBRATIONVAL = Double.MinValue;
                            _empty.HOSEID = Double.MinValue;
                            _empty.TotalSalesWeight = Double.MinValue;
                            // Assigned after all other properties; each setter call also reset
                            // _items, so the first Items read on Empty builds its dictionary from
                            // these sentinel values.
                            _empty.TransactionDate = MxConstants.DATETIME_NULL;
                }
                // _transactionID and _uniqueID are not set on this instance; only the listed
                // properties carry sentinel values.
                return _empty;
            }
        }   
        #endregion
        
        #region Meta-Data Members

        /// <summary>
		/// This Method returns a PropertyInfoCollection of the class definition.
		/// </summary>
		/// <returns>a PropertyInfoCollection of all Meta Data Elements</returns>
		public static PropertyInfoCollection PropertyInformation()
		{
            // Type.GetProperty returns null when no public property has the given name, so a
            // misspelled name adds a null entry rather than failing here.
            PropertyInfoCollection props = new PropertyInfoCollection();
            Type info = typeof (FuelPumpReading);
                            // Adding a field means keeping these in step: the backing field, its
                            // FuelPumpReadingIndex position, the record constructor read, the full
                            // and dictionary constructors, Items, Empty and this list, which all
                            // use the same order and names.
                            props.Add(info.GetProperty("ShiftControlID"));
                props.Add(info.GetProperty("PumpID"));
                props.Add(info.GetProperty("Grade"));
                props.Add(info.GetProperty("OpenMeterVolume"));
                props.Add(info.GetProperty("CloseMeterVolume"));
                props.Add(info.GetProperty("SalesVolume"));
                props.Add(info.GetProperty("DriveOffVolume"));
                props.Add(info.GetProperty("TestVolume"));
                props.Add(info.GetProperty("MeterAdjustmentVolume"));
                props.Add(info.GetProperty("CalculateSalesVolume"));
                props.Add(info.GetProperty("VarianceVolume"));
                props.Add(info.GetProperty("OpenMeterAmount"));
                props.Add(info.GetProperty("CloseMeterAmount"));
                props.Add(info.GetProperty("SalesAmount"));
                props.Add(info.GetProperty("DriveOffAmount"));
                props.Add(info.GetProperty("TestAmount"));
                props.Add(info.GetProperty("MeterAdjustmentAmount"));
                props.Add(info.GetProperty("CalculateSalesAmount"));
                props.Add(info.GetProperty("VarianceAmount"));
                props.Add(info.GetProperty("ItemCode"));
                props.Add(info.GetProperty("DiscountAmount"));
                props.Add(info.GetProperty("MANUALOPENVOLUME"));
                props.Add(info.GetProperty("MANUALCLOSEVOLUME"));
                props.Add(info.GetProperty("CloseQtyUpdated"));
                props.Add(info.GetProperty("CloseValUpdated"));
                props.Add(info.GetProperty("AdjustmentReason"));
                props.Add(info.GetProperty("ItemCodeEx"));
                props.Add(info.GetProperty("Readingdate"));
                props.Add(info.GetProperty("ReadingTime"));
                props.Add(info.GetProperty("OpenReadingType"));
                props.Add(info.GetProperty("CloseReadingType"));
                props.Add(info.GetProperty("OWNUSEQTY"));
                props.Add(info.GetProperty("OWNUSEVAL"));
                props.Add(info.GetProperty("CALIBRATIONQTY"));
                props.Add(info.GetProperty("CALIBRATIONVAL"));
                props.Add(info.GetProperty("HOSEID"));
                props.Add(info.GetProperty("TotalSalesWeight"));
                props.Add(info.GetProperty("TransactionDate"));
            // A new collection is built on each call, so callers can modify the returned
            // collection without affecting later calls.
            return props;
		}
		
		/// <summary>
		/// This Method returns a PropertyInfoCollection of the class definition.
		/// </summary>
		/// <returns>a PropertyInfoCollection of all Meta Data Elements</returns>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// Returns the same property list as PropertyInformation, built afresh on each call.
			return PropertyInformation();
		}
		
		#endregion	

        /// <summary>
        /// Positions of each field in the Retalix record, cast to int and passed to GetFieldValue
        /// by the record constructor. They run contiguously from 4 to 40, 37 members in all;
        /// positions below 4 are not read here.
        /// </summary>
        private enum FuelPumpReadingIndex
        {
            ShiftControlID = 4,
            PumpID = 5,
            Grade = 6,
            OpenMeterVolume = 7,
            CloseMeterVolume = 8,
            SalesVolume = 9,
            DriveOffVolume = 10,
            TestVolume = 11,
            MeterAdjustmentVolume = 12,
            CalculateSalesVolume = 13,
            VarianceVolume = 14,
            OpenMeterAmount = 15,
            CloseMeterAmount = 16,
            SalesAmount = 17,
            DriveOffAmount = 18,
            TestAmount = 19,
            MeterAdjustmentAmount = 20,
            CalculateSalesAmount = 21,
            VarianceAmount = 22,
            ItemCode = 23,
            DiscountAmount = 24,
            MANUALOPENVOLUME = 25,
            MANUALCLOSEVOLUME = 26,
            CloseQtyUpdated = 27,
            CloseValUpdated = 28,
            AdjustmentReason = 29,
            ItemCodeEx = 30,
            Readingdate = 31,
            ReadingTime = 32,
            OpenReadingType = 33,
            CloseReadingType = 34,
            OWNUSEQTY = 35,
            OWNUSEVAL = 36,
            CALIBRATIONQTY = 37,
            CALIBRATIONVAL = 38,
            HOSEID = 39,
            /// <summary>
            /// The last position read; a record with fewer fields reaches the default passed to
            /// GetFieldValue only as far as that method allows.
            /// </summary>
            TotalSalesWeight = 40
        }

        /// <summary>
        /// Type of Reading
        /// </summary>
        public enum FuelPumpReadingType
        {
            /// <summary>
            /// Member names become text in SalesMain lines through ToString, so renaming a member
            /// changes the emitted value; the numeric values are not used in this class.
            /// ToSalesMain uses PumpTest, MeterReading, MeterAdjustment and MeterVariance, while
            /// PumpRollover and PumpSwapOut are not referenced in this class.
            /// </summary>
            PumpTest = 0,
            MeterReading = 1,
            MeterAdjustment = 2,
            MeterVariance = 3,
            PumpRollover = 4,
            PumpSwapOut = 5
        }
    }
}
