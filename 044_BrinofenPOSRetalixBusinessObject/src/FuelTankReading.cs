/*
 * Turns one fuel tank reading record from a Retalix batch into a bindable business object and,
 * when a manual stock figure is present, into sales rows. RecordHandler builds a reading from a
 * RetalixRecordInfo, whose constructor reads 41 positional fields, derives a transaction date and
 * a numeric transaction ID, and registers the reading as a key in the batch's translated data
 * unless an equal key is already there. ToSalesMain then emits a header row plus a tank-dip row,
 * or null when the manual quantity on hand is zero. Each of the 42 reading values is also exposed
 * through a notifying property whose setter clears the cached name-to-value map behind Items. The
 * dictionary constructor, Empty and PropertyInformation reuse the same 42 names for round trips
 * and reflection.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Data.SqlTypes;
using System.Reflection;
using System.Collections;
using System.Diagnostics;

using Brinofen.Common.Data;
using RENVATEC.Utilities;

using Brinofen.POS.Retalix.BusinessObjects.Interfaces;

namespace Brinofen.POS.Retalix.BusinessObjects
{
    /// <summary>
    /// The class declares no _recordInfo, _uniqueID, _transactionID or OnPropertyChanged of its
    /// own, so these come from RetalixLineBase. The record constructor fills the first three of
    /// them, and every property setter calls OnPropertyChanged.
    /// </summary>
    [Serializable]
    public class FuelTankReading : RetalixLineBase, IRetalixHeader
    {
        TicketTypeStatus _typeStatus;
        public TicketTypeStatus TypeStatus { get { return _typeStatus; } }
        /// <summary>
        /// TankDip is the only member. Its name, taken through ToString, is the text written into
        /// the type position of the FUEL row in ToSalesMain, so renaming the member changes the
        /// emitted data.
        /// </summary>
        public enum FuelTankReadingType
        {
            TankDip
        }
        /// <summary>
        /// The field starts at 1. No code in this class assigns it afterwards, and it is private,
        /// so MasterQuantity reports 1 for every reading.
        /// </summary>
        private double _masterQuantity = 1;
        public double MasterQuantity { get { return _masterQuantity; } }

        /// <summary>
        /// These are the column positions of each value in the incoming record; the record
        /// constructor reads them by casting each member to int. The numbers run without gaps from
        /// 4 to 44, so this class does not read positions 0 to 3. Inserting a column in the record
        /// format means shifting every later number here.
        /// </summary>
        private enum FuelTankReadingIndex
        {
            ShiftControlID = 4,
            TankID = 5,
            OpenVolume = 6,
            CloseVolume = 7,
            PureSalesVolume = 8,
            BlendedSalesVolume = 9,
            TotalSalesVolume = 10,
            DeliveryVolume = 11,
            WaterVolume = 12,
            CalculateCloseVolume = 13,
            CalculateSalesVolume = 14,
            VarianceVolume = 15,
            Temperature = 16,
            ItemCode = 17,
            GrossStick = 18,
            WaterStick = 19,
            NetStick = 20,
            CountingType = 21,
            SavedOpenVolume = 22,
            ManualTankTempDeg = 23,
            ManualGrossStickcm = 24,
            ManualWaterVolumeLtr = 25,
            UserId = 26,
            ManualQuantityOnhand = 27,
            ManagerInformativeIndicationCount = 28,
            RegionalManagerInformativeIndicationCount = 29,
            RegionalManageroverridingIndicationCount = 30,
            LastQty = 31,
            ItemCodeEx = 32,
            TANKATGVALID = 33,
            ManagerInformativeSet = 34,
            RegionalManagerOverridingSet = 35,
            Readingdate = 36,
            ReadingTime = 37,
            ActualCloseVolume15degrees = 38,
            CalculatedCloseVolume15degrees = 39,
            ActualOpenWeight = 40,
            CalculatedOpenWeight = 41,
            ActualCloseWeight = 42,
            CalculatedCloseWeight = 43,
            TankCapacity = 44,
        }
       /// <summary>
       /// Builds a reading from the record and files it as a new key in data.TranslatedData with an
       /// empty line list. When an equal key is already present it returns false and adds nothing,
       /// so a repeated reading is dropped rather than replacing the first. Key equality is
       /// whatever comparison the TranslatedData collection applies to FuelTankReading. Any
       /// exception from the constructor, such as a date that fails to parse, reaches the caller
       /// before the collection is touched.
       /// </summary>
       public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            FuelTankReading ctx = new FuelTankReading(record);
            if (data.TranslatedData.ContainsKey(ctx))
            {
                // A duplicate leaves the existing key and its line list untouched.
                return false;
            }
            // The reading starts with an empty line list, and this method adds no lines to it.
            data.TranslatedData.Add(ctx, new List<IRetalixLine>());
            return true;
        }
        /// <summary>
        /// Passes the record to the base first, then copies every positional field straight into
        /// its backing field. This bypasses the setters, so no change notifications fire and _items
        /// stays unbuilt. The defaults given to GetFieldValue are zero for numbers and string.Empty
        /// for text, not the MinValue and null markers that the dictionary constructor and Empty
        /// use. After the fields are read, it derives _transactionDate, _uniqueID and
        /// _transactionID.
        /// </summary>
        public FuelTankReading(RetalixRecordInfo record): base(record)
        {

            // The shift and tank IDs are read first because the transaction ID built at the end of
            // this constructor is made from them.
            record.GetFieldValue((int)FuelTankReadingIndex.ShiftControlID, out _shiftControlID, 0);
            record.GetFieldValue((int)FuelTankReadingIndex.TankID, out _tankID, 0);
            record.GetFieldValue((int)FuelTankReadingIndex.OpenVolume, out _openVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.CloseVolume, out _closeVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.PureSalesVolume, out _pureSalesVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.BlendedSalesVolume, out _blendedSalesVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.TotalSalesVolume, out _totalSalesVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.DeliveryVolume, out _deliveryVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.WaterVolume, out _waterVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.CalculateCloseVolume, out _calculateCloseVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.CalculateSalesVolume, out _calculateSalesVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.VarianceVolume, out _varianceVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.Temperature, out _temperature, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.ItemCode, out _itemCode, 0);
            record.GetFieldValue((int)FuelTankReadingIndex.GrossStick, out _grossStick, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.WaterStick, out _waterStick, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.NetStick, out _netStick, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.CountingType, out _countingType, 0);
            record.GetFieldValue((int)FuelTankReadingIndex.SavedOpenVolume, out _savedOpenVolume, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.ManualTankTempDeg, out _manualTankTempDeg, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.ManualGrossStickcm, out _manualGrossStickcm, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.ManualWaterVolumeLtr, out _manualWaterVolumeLtr, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.UserId, out _userId, 0);
            // This value alone decides whether ToSalesMain emits a FUEL row, so a zero read here
            // leads to a null result there.
            record.GetFieldValue((int)FuelTankReadingIndex.ManualQuantityOnhand, out _manualQuantityOnhand, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.ManagerInformativeIndicationCount, out _managerInformativeIndicationCount, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.RegionalManagerInformativeIndicationCount, out _regionalManagerInformativeIndicationCount, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.RegionalManageroverridingIndicationCount, out _regionalManageroverridingIndicationCount, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.LastQty, out _lastQty, 0d);
            // Text fields default to string.Empty. A missing date or time therefore reaches the
            // IsNullOrEmpty check below as empty rather than null.
            record.GetFieldValue((int)FuelTankReadingIndex.ItemCodeEx, out _itemCodeEx, string.Empty);
            record.GetFieldValue((int)FuelTankReadingIndex.TANKATGVALID, out _tANKATGVALID, string.Empty);
            record.GetFieldValue((int)FuelTankReadingIndex.ManagerInformativeSet, out _managerInformativeSet, string.Empty);
            record.GetFieldValue((int)FuelTankReadingIndex.RegionalManagerOverridingSet, out _regionalManagerOverridingSet, string.Empty);
            // Readingdate and ReadingTime are kept as raw text. They are combined into a DateTime
            // only once, below, and are not parsed again if the properties change later.
            record.GetFieldValue((int)FuelTankReadingIndex.Readingdate, out _readingdate, string.Empty);
            record.GetFieldValue((int)FuelTankReadingIndex.ReadingTime, out _readingTime, string.Empty);
            record.GetFieldValue((int)FuelTankReadingIndex.ActualCloseVolume15degrees, out _actualCloseVolume15degrees, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.CalculatedCloseVolume15degrees, out _calculatedCloseVolume15degrees, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.ActualOpenWeight, out _actualOpenWeight, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.CalculatedOpenWeight, out _calculatedOpenWeight, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.ActualCloseWeight, out _actualCloseWeight, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.CalculatedCloseWeight, out _calculatedCloseWeight, 0d);
            record.GetFieldValue((int)FuelTankReadingIndex.TankCapacity, out _tankCapacity, 0d);

            // Both parts must be non-empty for the reading's own timestamp to be used. If either
            // is empty, the batch date is used instead and the other part is ignored; for example,
            // a date with an empty time still gives the batch date. The two parts are joined with
            // one space and must match RetalixConfiguration.RetalixDateTimeFormat exactly,
            // otherwise ParseExact throws FormatException and no reading is built. The null
            // provider makes the parse use the current culture.
            if ((!string.IsNullOrEmpty(_readingdate)) && (!string.IsNullOrEmpty(_readingTime)))
                _transactionDate = DateTime.ParseExact(string.Format("{0} {1}", _readingdate, _readingTime), RetalixConfiguration.RetalixDateTimeFormat, null);
            else
                _transactionDate = _recordInfo.BatchDate;
            // This is only the string form of the record type. Readings of the same record type
            // therefore get the same value here, whatever their shift or tank.
            _uniqueID = record.RecordType.ToString();
            // The transaction ID is the record type number followed by the shift and tank IDs,
            // each padded to at least two digits. For example, record type 7, shift 3 and tank 12
            // give "70312", which parses to 70312. A shift or tank ID of 100 or more takes three
            // digits, so two different readings can produce the same ID. A negative shift or tank
            // ID places a minus sign inside the text, and the parse then throws FormatException.
            _transactionID = long.Parse(
                string.Format("{0}{1:00}{2:00}",
                _recordInfo.RecordTypeNumber,
                _shiftControlID,
                _tankID).Trim());
        }
        /// <summary>
        /// Maps the reading to sales rows. The header row is always built first, and a FUEL row
        /// follows only when the manual quantity on hand is non-zero; without a FUEL row the method
        /// returns null, so callers must handle null. Example: a quantity of 0 gives null, and
        /// 250.5 gives a two-row list with the header first and the FUEL row second. The method
        /// only reads fields and builds a fresh list on each call.
        /// </summary>
        public SalesMainList ToSalesMain()
        {
            // A new list is made on each call. The header is added before the FUEL decision, so it
            // is built even in the cases that end in null.
            SalesMainList ctx = new SalesMainList();
            // isValid becomes true only when the FUEL row is added, and it is the only thing
            // tested at the end.
            bool isValid = false;
            // The header row is marked "H". It carries the transaction ID in two argument
            // positions, the tank ID in two positions, the reading's transaction date and the
            // batch date, with zero or empty values elsewhere. _recordInfo.BatchDate is
            // dereferenced here, and neither the parameter-list constructor nor the dictionary
            // constructor assigns _recordInfo itself.
            ctx.Add(new SalesMain(
                null,
                "H",
                _transactionID,
                string.Empty,
                null,
                _tankID,
                _transactionDate,
                0,
                (decimal)0,
                0,
                string.Empty,
                string.Empty,
                0,
                _tankID,
                string.Empty,
                0,
                0,
                0,
                (decimal)0,
                string.Empty,
                null,
                string.Empty,
                _transactionID,
                0,
                null,
                _recordInfo.BatchDate));


            // This is an exact comparison with zero. Both 0.0 and -0.0 skip the FUEL row, but any
            // other value enters, including tiny rounding leftovers and NaN. Double.MinValue,
            // which the dictionary constructor and Empty use as their missing-value marker, is
            // also non-zero. For it, as for NaN, infinities and magnitudes beyond decimal's range
            // of about 7.9e28, the decimal conversion below throws OverflowException.
            if (_manualQuantityOnhand != 0)
            {
                isValid = true;
                // The FUEL row has the same transaction ID, tank ID and dates as the header, with
                // the text "TankDip" in the fourth position. The quantity on hand is passed both
                // as a double and as a decimal. In the tenth position it passes null where the
                // header passes 0.
                ctx.Add(new SalesMain(
                    null,
                    "FUEL",
                    _transactionID,
                    FuelTankReadingType.TankDip.ToString(),
                    null,
                    _tankID,
                    _transactionDate,
                    _manualQuantityOnhand,
                    (decimal)_manualQuantityOnhand,
                    null,
                    string.Empty,
                    string.Empty,
                    0,
                    _tankID,
                    string.Empty,
                    0,
                    0,
                    0,
                    (decimal)0,
                    string.Empty,
                    null,
                    string.Empty,
                    _transactionID,
                    0,
                    null,
                    _recordInfo.BatchDate));
            }

            // In this case the header built above is dropped rather than returned on its own.
            if (!isValid)
                return null;

            return ctx;
        }

        /// <summary>
        /// Hiding the backing fields from the debugger's variable view means only the properties
        /// show when a reading is inspected.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        int _shiftControlID;
        /// <summary>
        /// Each setter follows one pattern. It acts only on a real change: it stores the value,
        /// raises OnPropertyChanged with the property's name, then sets _items to null so the next
        /// Items read rebuilds the map. Changing the shift ID after construction does not recompute
        /// _transactionID, which was fixed from the value the record supplied.
        /// </summary>
        public virtual int ShiftControlID
        {
            get { return _shiftControlID; }
            set
            {
                if (!(_shiftControlID == value))
                {
                    _shiftControlID = value;
                    OnPropertyChanged("ShiftControlID");
                    // The cache is cleared after the notification. A handler that reads Items from
                    // inside OnPropertyChanged therefore still gets the previously built map with
                    // the old value.
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        int _tankID;
        /// <summary>
        /// As with ShiftControlID, a new tank ID shows in Items and in the rows ToSalesMain builds,
        /// but the transaction ID derived at construction stays as it was. The two can then
        /// describe different tanks.
        /// </summary>
        public virtual int TankID
        {
            get { return _tankID; }
            set
            {
                if (!(_tankID == value))
                {
                    _tankID = value;
                    OnPropertyChanged("TankID");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _openVolume;
        /// <summary>
        /// Double setters compare with Equals rather than ==. The difference shows with NaN:
        /// setting NaN over NaN counts as no change and raises nothing, whereas == would treat
        /// every NaN as a change. 0.0 and -0.0 count as equal either way.
        /// </summary>
        public virtual double OpenVolume
        {
            get { return _openVolume; }
            set
            {
                // Example: with OpenVolume at 1200.0, setting 1200.0 again raises nothing and
                // keeps the cached Items. Setting 1250.0 raises "OpenVolume", and the next Items
                // read shows 1250.0.
                if (!_openVolume.Equals(value))
                {
                    _openVolume = value;
                    OnPropertyChanged("OpenVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _closeVolume;
        public virtual double CloseVolume
        {
            get { return _closeVolume; }
            set
            {
                if (!_closeVolume.Equals(value))
                {
                    _closeVolume = value;
                    OnPropertyChanged("CloseVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _pureSalesVolume;
        public virtual double PureSalesVolume
        {
            get { return _pureSalesVolume; }
            set
            {
                if (!_pureSalesVolume.Equals(value))
                {
                    _pureSalesVolume = value;
                    OnPropertyChanged("PureSalesVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _blendedSalesVolume;
        public virtual double BlendedSalesVolume
        {
            get { return _blendedSalesVolume; }
            set
            {
                if (!_blendedSalesVolume.Equals(value))
                {
                    _blendedSalesVolume = value;
                    OnPropertyChanged("BlendedSalesVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _totalSalesVolume;
        public virtual double TotalSalesVolume
        {
            get { return _totalSalesVolume; }
            set
            {
                if (!_totalSalesVolume.Equals(value))
                {
                    _totalSalesVolume = value;
                    OnPropertyChanged("TotalSalesVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _deliveryVolume;
        public virtual double DeliveryVolume
        {
            get { return _deliveryVolume; }
            set
            {
                if (!_deliveryVolume.Equals(value))
                {
                    _deliveryVolume = value;
                    OnPropertyChanged("DeliveryVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _waterVolume;
        public virtual double WaterVolume
        {
            get { return _waterVolume; }
            set
            {
                if (!_waterVolume.Equals(value))
                {
                    _waterVolume = value;
                    OnPropertyChanged("WaterVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _calculateCloseVolume;
        public virtual double CalculateCloseVolume
        {
            get { return _calculateCloseVolume; }
            set
            {
                if (!_calculateCloseVolume.Equals(value))
                {
                    _calculateCloseVolume = value;
                    OnPropertyChanged("CalculateCloseVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _calculateSalesVolume;
        public virtual double CalculateSalesVolume
        {
            get { return _calculateSalesVolume; }
            set
            {
                if (!_calculateSalesVolume.Equals(value))
                {
                    _calculateSalesVolume = value;
                    OnPropertyChanged("CalculateSalesVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _varianceVolume;
        public virtual double VarianceVolume
        {
            get { return _varianceVolume; }
            set
            {
                if (!_varianceVolume.Equals(value))
                {
                    _varianceVolume = value;
                    OnPropertyChanged("VarianceVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _temperature;
        public virtual double Temperature
        {
            get { return _temperature; }
            set
            {
                if (!_temperature.Equals(value))
                {
                    _temperature = value;
                    OnPropertyChanged("Temperature");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        int _itemCode;
        public virtual int ItemCode
        {
            get { return _itemCode; }
            set
            {
                if (!(_itemCode == value))
                {
                    _itemCode = value;
                    OnPropertyChanged("ItemCode");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _grossStick;
        public virtual double GrossStick
        {
            get { return _grossStick; }
            set
            {
                if (!_grossStick.Equals(value))
                {
                    _grossStick = value;
                    OnPropertyChanged("GrossStick");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _waterStick;
        public virtual double WaterStick
        {
            get { return _waterStick; }
            set
            {
                if (!_waterStick.Equals(value))
                {
                    _waterStick = value;
                    OnPropertyChanged("WaterStick");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _netStick;
        public virtual double NetStick
        {
            get { return _netStick; }
            set
            {
                if (!_netStick.Equals(value))
                {
                    _netStick = value;
                    OnPropertyChanged("NetStick");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        int _countingType;
        public virtual int CountingType
        {
            get { return _countingType; }
            set
            {
                if (!(_countingType == value))
                {
                    _countingType = value;
                    OnPropertyChanged("CountingType");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _savedOpenVolume;
        public virtual double SavedOpenVolume
        {
            get { return _savedOpenVolume; }
            set
            {
                if (!_savedOpenVolume.Equals(value))
                {
                    _savedOpenVolume = value;
                    OnPropertyChanged("SavedOpenVolume");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _manualTankTempDeg;
        public virtual double ManualTankTempDeg
        {
            get { return _manualTankTempDeg; }
            set
            {
                if (!_manualTankTempDeg.Equals(value))
                {
                    _manualTankTempDeg = value;
                    OnPropertyChanged("ManualTankTempDeg");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _manualGrossStickcm;
        public virtual double ManualGrossStickcm
        {
            get { return _manualGrossStickcm; }
            set
            {
                if (!_manualGrossStickcm.Equals(value))
                {
                    _manualGrossStickcm = value;
                    OnPropertyChanged("ManualGrossStickcm");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _manualWaterVolumeLtr;
        public virtual double ManualWaterVolumeLtr
        {
            get { return _manualWaterVolumeLtr; }
            set
            {
                if (!_manualWaterVolumeLtr.Equals(value))
                {
                    _manualWaterVolumeLtr = value;
                    OnPropertyChanged("ManualWaterVolumeLtr");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        int _userId;
        public virtual int UserId
        {
            get { return _userId; }
            set
            {
                if (!(_userId == value))
                {
                    _userId = value;
                    OnPropertyChanged("UserId");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _manualQuantityOnhand;
        /// <summary>
        /// ToSalesMain tests only this value. Setting it to zero makes ToSalesMain return null; any
        /// other value makes it add a FUEL row carrying this amount.
        /// </summary>
        public virtual double ManualQuantityOnhand
        {
            get { return _manualQuantityOnhand; }
            set
            {
                if (!_manualQuantityOnhand.Equals(value))
                {
                    _manualQuantityOnhand = value;
                    OnPropertyChanged("ManualQuantityOnhand");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _managerInformativeIndicationCount;
        public virtual double ManagerInformativeIndicationCount
        {
            get { return _managerInformativeIndicationCount; }
            set
            {
                if (!_managerInformativeIndicationCount.Equals(value))
                {
                    _managerInformativeIndicationCount = value;
                    OnPropertyChanged("ManagerInformativeIndicationCount");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _regionalManagerInformativeIndicationCount;
        public virtual double RegionalManagerInformativeIndicationCount
        {
            get { return _regionalManagerInformativeIndicationCount; }
            set
            {
                if (!_regionalManagerInformativeIndicationCount.Equals(value))
                {
                    _regionalManagerInformativeIndicationCount = value;
                    OnPropertyChanged("RegionalManagerInformativeIndicationCount");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _regionalManageroverridingIndicationCount;
        public virtual double RegionalManageroverridingIndicationCount
        {
            get { return _regionalManageroverridingIndicationCount; }
            set
            {
                if (!_regionalManageroverridingIndicationCount.Equals(value))
                {
                    _regionalManageroverridingIndicationCount = value;
                    OnPropertyChanged("RegionalManageroverridingIndicationCount");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _lastQty;
        public virtual double LastQty
        {
            get { return _lastQty; }
            set
            {
                if (!_lastQty.Equals(value))
                {
                    _lastQty = value;
                    OnPropertyChanged("LastQty");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        string _itemCodeEx;
        /// <summary>
        /// String setters compare with ==, which compares values ordinally. null and string.Empty
        /// count as different, so switching between them raises a change and clears the cache.
        /// </summary>
        public virtual string ItemCodeEx
        {
            get { return _itemCodeEx; }
            set
            {
                if (!(_itemCodeEx == value))
                {
                    _itemCodeEx = value;
                    OnPropertyChanged("ItemCodeEx");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        string _tANKATGVALID;
        public virtual string TANKATGVALID
        {
            get { return _tANKATGVALID; }
            set
            {
                if (!(_tANKATGVALID == value))
                {
                    _tANKATGVALID = value;
                    OnPropertyChanged("TANKATGVALID");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        string _managerInformativeSet;
        public virtual string ManagerInformativeSet
        {
            get { return _managerInformativeSet; }
            set
            {
                if (!(_managerInformativeSet == value))
                {
                    _managerInformativeSet = value;
                    OnPropertyChanged("ManagerInformativeSet");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        string _regionalManagerOverridingSet;
        public virtual string RegionalManagerOverridingSet
        {
            get { return _regionalManagerOverridingSet; }
            set
            {
                if (!(_regionalManagerOverridingSet == value))
                {
                    _regionalManagerOverridingSet = value;
                    OnPropertyChanged("RegionalManagerOverridingSet");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        string _readingdate;
        /// <summary>
        /// Changing the date or time text here does not recompute TransactionDate, which is derived
        /// only in the record constructor. After such a change the text and TransactionDate may
        /// describe different moments.
        /// </summary>
        public virtual string Readingdate
        {
            get { return _readingdate; }
            set
            {
                if (!(_readingdate == value))
                {
                    _readingdate = value;
                    OnPropertyChanged("Readingdate");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        string _readingTime;
        public virtual string ReadingTime
        {
            get { return _readingTime; }
            set
            {
                if (!(_readingTime == value))
                {
                    _readingTime = value;
                    OnPropertyChanged("ReadingTime");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _actualCloseVolume15degrees;
        public virtual double ActualCloseVolume15degrees
        {
            get { return _actualCloseVolume15degrees; }
            set
            {
                if (!_actualCloseVolume15degrees.Equals(value))
                {
                    _actualCloseVolume15degrees = value;
                    OnPropertyChanged("ActualCloseVolume15degrees");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _calculatedCloseVolume15degrees;
        public virtual double CalculatedCloseVolume15degrees
        {
            get { return _calculatedCloseVolume15degrees; }
            set
            {
                if (!_calculatedCloseVolume15degrees.Equals(value))
                {
                    _calculatedCloseVolume15degrees = value;
                    OnPropertyChanged("CalculatedCloseVolume15degrees");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _actualOpenWeight;
        public virtual double ActualOpenWeight
        {
            get { return _actualOpenWeight; }
            set
            {
                if (!_actualOpenWeight.Equals(value))
                {
                    _actualOpenWeight = value;
                    OnPropertyChanged("ActualOpenWeight");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _calculatedOpenWeight;
        public virtual double CalculatedOpenWeight
        {
            get { return _calculatedOpenWeight; }
            set
            {
                if (!_calculatedOpenWeight.Equals(value))
                {
                    _calculatedOpenWeight = value;
                    OnPropertyChanged("CalculatedOpenWeight");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _actualCloseWeight;
        public virtual double ActualCloseWeight
        {
            get { return _actualCloseWeight; }
            set
            {
                if (!_actualCloseWeight.Equals(value))
                {
                    _actualCloseWeight = value;
                    OnPropertyChanged("ActualCloseWeight");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _calculatedCloseWeight;
        public virtual double CalculatedCloseWeight
        {
            get { return _calculatedCloseWeight; }
            set
            {
                if (!_calculatedCloseWeight.Equals(value))
                {
                    _calculatedCloseWeight = value;
                    OnPropertyChanged("CalculatedCloseWeight");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        double _tankCapacity;
        public virtual double TankCapacity
        {
            get { return _tankCapacity; }
            set
            {
                if (!_tankCapacity.Equals(value))
                {
                    _tankCapacity = value;
                    OnPropertyChanged("TankCapacity");
                    _items = null;
                }
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        DateTime _transactionDate;
        /// <summary>
        /// DateTime == compares ticks only and ignores Kind, so replacing a value with the same
        /// instant in a different Kind raises no change. ToSalesMain writes this value into the
        /// date position of both rows.
        /// </summary>
        public virtual DateTime TransactionDate
        {
            get { return _transactionDate; }
            set
            {
                if (!(_transactionDate == value))
                {
                    _transactionDate = value;
                    OnPropertyChanged("TransactionDate");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Leaves every field at its type default (zero, null, or DateTime.MinValue for the date),
        /// except _masterQuantity, which its initializer sets to 1. Empty and the other two
        /// non-record constructors all start from this one.
        /// </summary>
        public FuelTankReading() { }
        /// <summary>
        /// Copies each argument straight into its backing field, in the order of the record layout,
        /// without raising notifications. It takes the transaction date as given and does not
        /// derive _transactionID or _uniqueID, so those keep whatever the base leaves. Readingdate
        /// and ReadingTime are not checked against transactionDate.
        /// </summary>
        public FuelTankReading(int shiftControlID, int tankID, double openVolume,
            double closeVolume, double pureSalesVolume, double blendedSalesVolume,
            double totalSalesVolume, double deliveryVolume, double waterVolume,
            double calculateCloseVolume, double calculateSalesVolume, double varianceVolume,
            double temperature, int itemCode, double grossStick,
            double waterStick, double netStick, int countingType,
            double savedOpenVolume, double manualTankTempDeg, double manualGrossStickcm,
            double manualWaterVolumeLtr, int userId, double manualQuantityOnhand,
            double managerInformativeIndicationCount, double regionalManagerInformativeIndicationCount, double regionalManageroverridingIndicationCount,
            double lastQty, string itemCodeEx, string tANKATGVALID,
            string managerInformativeSet, string regionalManagerOverridingSet, string readingdate,
            string readingTime, double actualCloseVolume15degrees, double calculatedCloseVolume15degrees,
            double actualOpenWeight, double calculatedOpenWeight, double actualCloseWeight,
            double calculatedCloseWeight, double tankCapacity, DateTime transactionDate)
            : this()
        {

            _shiftControlID = shiftControlID;
            _tankID = tankID;
            _openVolume = openVolume;
            _closeVolume = closeVolume;
            _pureSalesVolume = pureSalesVolume;
            _blendedSalesVolume = blendedSalesVolume;
            _totalSalesVolume = totalSalesVolume;
            _deliveryVolume = deliveryVolume;
            _waterVolume = waterVolume;
            _calculateCloseVolume = calculateCloseVolume;
            _calculateSalesVolume = calculateSalesVolume;
            _varianceVolume = varianceVolume;
            _temperature = temperature;
            _itemCode = itemCode;
            _grossStick = grossStick;
            _waterStick = waterStick;
            _netStick = netStick;
            _countingType = countingType;
            _savedOpenVolume = savedOpenVolume;
            _manualTankTempDeg = manualTankTempDeg;
            _manualGrossStickcm = manualGrossStickcm;
            _manualWaterVolumeLtr = manualWaterVolumeLtr;
            _userId = userId;
            _manualQuantityOnhand = manualQuantityOnhand;
            _managerInformativeIndicationCount = managerInformativeIndicationCount;
            _regionalManagerInformativeIndicationCount = regionalManagerInformativeIndicationCount;
            _regionalManageroverridingIndicationCount = regionalManageroverridingIndicationCount;
            _lastQty = lastQty;
            _itemCodeEx = itemCodeEx;
            _tANKATGVALID = tANKATGVALID;
            _managerInformativeSet = managerInformativeSet;
            _regionalManagerOverridingSet = regionalManagerOverridingSet;
            _readingdate = readingdate;
            _readingTime = readingTime;
            _actualCloseVolume15degrees = actualCloseVolume15degrees;
            _calculatedCloseVolume15degrees = calculatedCloseVolume15degrees;
            _actualOpenWeight = actualOpenWeight;
            _calculatedOpenWeight = calculatedOpenWeight;
            _actualCloseWeight = actualCloseWeight;
            _calculatedCloseWeight = calculatedCloseWeight;
            _tankCapacity = tankCapacity;
            _transactionDate = transactionDate;

        }
        /// <summary>
        /// Fills every field from a name-keyed dictionary. Its keys are the same names that Items
        /// writes, so the map from one reading's Items supplies a key for every field here. The
        /// third argument to each lookup is the same MinValue, null or MxConstants.DATETIME_NULL
        /// marker that Empty assigns to that field. _transactionID and _uniqueID are not derived
        /// here.
        /// </summary>
        public FuelTankReading(IDictionary dictionary)
            : this()
        {

            _shiftControlID = DataHelper.TryGetValueFromDictionary(dictionary, "ShiftControlID", Int32.MinValue);
            _tankID = DataHelper.TryGetValueFromDictionary(dictionary, "TankID", Int32.MinValue);
            _openVolume = DataHelper.TryGetValueFromDictionary(dictionary, "OpenVolume", Double.MinValue);
            _closeVolume = DataHelper.TryGetValueFromDictionary(dictionary, "CloseVolume", Double.MinValue);
            _pureSalesVolume = DataHelper.TryGetValueFromDictionary(dictionary, "PureSalesVolume", Double.MinValue);
            _blendedSalesVolume = DataHelper.TryGetValueFromDictionary(dictionary, "BlendedSalesVolume", Double.MinValue);
            _totalSalesVolume = DataHelper.TryGetValueFromDictionary(dictionary, "TotalSalesVolume", Double.MinValue);
            _deliveryVolume = DataHelper.TryGetValueFromDictionary(dictionary, "DeliveryVolume", Double.MinValue);
            _waterVolume = DataHelper.TryGetValueFromDictionary(dictionary, "WaterVolume", Double.MinValue);
            _calculateCloseVolume = DataHelper.TryGetValueFromDictionary(dictionary, "CalculateCloseVolume", Double.MinValue);
            _calculateSalesVolume = DataHelper.TryGetValueFromDictionary(dictionary, "CalculateSalesVolume", Double.MinValue);
            _varianceVolume = DataHelper.TryGetValueFromDictionary(dictionary, "VarianceVolume", Double.MinValue);
            _temperature = DataHelper.TryGetValueFromDictionary(dictionary, "Temperature", Double.MinValue);
            _itemCode = DataHelper.TryGetValueFromDictionary(dictionary, "ItemCode", Int32.MinValue);
            _grossStick = DataHelper.TryGetValueFromDictionary(dictionary, "GrossStick", Double.MinValue);
            _waterStick = DataHelper.TryGetValueFromDictionary(dictionary, "WaterStick", Double.MinValue);
            _netStick = DataHelper.TryGetValueFromDictionary(dictionary, "NetStick", Double.MinValue);
            _countingType = DataHelper.TryGetValueFromDictionary(dictionary, "CountingType", Int32.MinValue);
            _savedOpenVolume = DataHelper.TryGetValueFromDictionary(dictionary, "SavedOpenVolume", Double.MinValue);
            _manualTankTempDeg = DataHelper.TryGetValueFromDictionary(dictionary, "ManualTankTempDeg", Double.MinValue);
            _manualGrossStickcm = DataHelper.TryGetValueFromDictionary(dictionary, "ManualGrossStickcm", Double.MinValue);
            _manualWaterVolumeLtr = DataHelper.TryGetValueFromDictionary(dictionary, "ManualWaterVolumeLtr", Double.MinValue);
            _userId = DataHelper.TryGetValueFromDictionary(dictionary, "UserId", Int32.MinValue);
            // Without this key the quantity becomes Double.MinValue, which ToSalesMain's zero test
            // lets through.
            _manualQuantityOnhand = DataHelper.TryGetValueFromDictionary(dictionary, "ManualQuantityOnhand", Double.MinValue);
            _managerInformativeIndicationCount = DataHelper.TryGetValueFromDictionary(dictionary, "ManagerInformativeIndicationCount", Double.MinValue);
            _regionalManagerInformativeIndicationCount = DataHelper.TryGetValueFromDictionary(dictionary, "RegionalManagerInformativeIndicationCount", Double.MinValue);
            _regionalManageroverridingIndicationCount = DataHelper.TryGetValueFromDictionary(dictionary, "RegionalManageroverridingIndicationCount", Double.MinValue);
            _lastQty = DataHelper.TryGetValueFromDictionary(dictionary, "LastQty", Double.MinValue);
            _itemCodeEx = DataHelper.TryGetValueFromDictionary(dictionary, "ItemCodeEx", (string)null);
            _tANKATGVALID = DataHelper.TryGetValueFromDictionary(dictionary, "TANKATGVALID", (string)null);
            _managerInformativeSet = DataHelper.TryGetValueFromDictionary(dictionary, "ManagerInformativeSet", (string)null);
            _regionalManagerOverridingSet = DataHelper.TryGetValueFromDictionary(dictionary, "RegionalManagerOverridingSet", (string)null);
            _readingdate = DataHelper.TryGetValueFromDictionary(dictionary, "Readingdate", (string)null);
            _readingTime = DataHelper.TryGetValueFromDictionary(dictionary, "ReadingTime", (string)null);
            _actualCloseVolume15degrees = DataHelper.TryGetValueFromDictionary(dictionary, "ActualCloseVolume15degrees", Double.MinValue);
            _calculatedCloseVolume15degrees = DataHelper.TryGetValueFromDictionary(dictionary, "CalculatedCloseVolume15degrees", Double.MinValue);
            _actualOpenWeight = DataHelper.TryGetValueFromDictionary(dictionary, "ActualOpenWeight", Double.MinValue);
            _calculatedOpenWeight = DataHelper.TryGetValueFromDictionary(dictionary, "CalculatedOpenWeight", Double.MinValue);
            _actualCloseWeight = DataHelper.TryGetValueFromDictionary(dictionary, "ActualCloseWeight", Double.MinValue);
            _calculatedCloseWeight = DataHelper.TryGetValueFromDictionary(dictionary, "CalculatedCloseWeight", Double.MinValue);
            _tankCapacity = DataHelper.TryGetValueFromDictionary(dictionary, "TankCapacity", Double.MinValue);
            // TransactionDate is taken directly as a date. Readingdate and ReadingTime above are
            // not used to rebuild it.
            _transactionDate = DataHelper.TryGetValueFromDictionary(dictionary, "TransactionDate", MxConstants.DATETIME_NULL);

        }
        /// <summary>
        /// Cache of name-to-value pairs, built lazily by Items and set to null by every setter.
        /// Null means it must be rebuilt on the next read.
        /// </summary>
        private Dictionary<string, object> _items;
        /// <summary>
        /// XmlIgnore keeps this computed map out of XML serialization. On the first read after a
        /// reset it adds all 42 values, TransactionDate last, under the property names in record
        /// order. The keys are distinct, so Dictionary.Add does not throw here. Callers receive the
        /// cached instance itself, so any edits they make to it remain until the next setter clears
        /// it.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Only the setters clear this cache. Because the constructors write fields before
                // any read, the first build always sees their values.
                if (_items == null)
                {
                    _items = new Dictionary<string, object>();
                    _items.Add("ShiftControlID", _shiftControlID);
                    _items.Add("TankID", _tankID);
                    _items.Add("OpenVolume", _openVolume);
                    _items.Add("CloseVolume", _closeVolume);
                    _items.Add("PureSalesVolume", _pureSalesVolume);
                    _items.Add("BlendedSalesVolume", _blendedSalesVolume);
                    _items.Add("TotalSalesVolume", _totalSalesVolume);
                    _items.Add("DeliveryVolume", _deliveryVolume);
                    _items.Add("WaterVolume", _waterVolume);
                    _items.Add("CalculateCloseVolume", _calculateCloseVolume);
                    _items.Add("CalculateSalesVolume", _calculateSalesVolume);
                    _items.Add("VarianceVolume", _varianceVolume);
                    _items.Add("Temperature", _temperature);
                    _items.Add("ItemCode", _itemCode);
                    _items.Add("GrossStick", _grossStick);
                    _items.Add("WaterStick", _waterStick);
                    _items.Add("NetStick", _netStick);
                    _items.Add("CountingType", _countingType);
                    _items.Add("SavedOpenVolume", _savedOpenVolume);
                    _items.Add("ManualTankTempDeg", _manualTankTempDeg);
                    _items.Add("ManualGrossStickcm", _manualGrossStickcm);
                    _items.Add("ManualWaterVolumeLtr", _manualWaterVolumeLtr);
                    _items.Add("UserId", _userId);
                    _items.Add("ManualQuantityOnhand", _manualQuantityOnhand);
                    _items.Add("ManagerInformativeIndicationCount", _managerInformativeIndicationCount);
                    _items.Add("RegionalManagerInformativeIndicationCount", _regionalManagerInformativeIndicationCount);
                    _items.Add("RegionalManageroverridingIndicationCount", _regionalManageroverridingIndicationCount);
                    _items.Add("LastQty", _lastQty);
                    _items.Add("ItemCodeEx", _itemCodeEx);
                    _items.Add("TANKATGVALID", _tANKATGVALID);
                    _items.Add("ManagerInformativeSet", _managerInformativeSet);
                    _items.Add("RegionalManagerOverridingSet", _regionalManagerOverridingSet);
                    _items.Add("Readingdate", _readingdate);
                    _items.Add("ReadingTime", _readingTime);
                    _items.Add("ActualCloseVolume15degrees", _actualCloseVolume15degrees);
                    _items.Add("CalculatedCloseVolume15degrees", _calculatedCloseVolume15degrees);
                    _items.Add("ActualOpenWeight", _actualOpenWeight);
                    _items.Add("CalculatedOpenWeight", _calculatedOpenWeight);
                    _items.Add("ActualCloseWeight", _actualCloseWeight);
                    _items.Add("CalculatedCloseWeight", _calculatedCloseWeight);
                    _items.Add("TankCapacity", _tankCapacity);
                    _items.Add("TransactionDate", _transactionDate);
                }
                return _items;
            }
        }
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        static FuelTankReading _empty;
        /// <summary>
        /// Returns a shared, lazily created marker instance: every number is at its type's
        /// MinValue, every string is null and the date is MxConstants.DATETIME_NULL. It is built
        /// through the public setters, so each assignment that changes a value raises
        /// OnPropertyChanged on the new object. The null string assignments match the already-null
        /// fields and raise nothing. The same mutable instance is returned on every call, so a
        /// setter used on it by one caller changes it for all callers.
        /// </summary>
        public static FuelTankReading Empty
        {
            get
            {
                if (_empty == null)
                {
                    // The parameterless constructor leaves _masterQuantity at 1 and does not
                    // assign _transactionID. The marker values below replace the other defaults.
                    _empty = new FuelTankReading();
                    _empty.ShiftControlID = Int32.MinValue;
                    _empty.TankID = Int32.MinValue;
                    _empty.OpenVolume = Double.MinValue;
                    _empty.CloseVolume = Double.MinValue;
                    _empty.PureSalesVolume = Double.MinValue;
                    _empty.BlendedSalesVolume = Double.MinValue;
                    _empty.TotalSalesVolume = Double.MinValue;
                    _empty.DeliveryVolume = Double.MinValue;
                    _empty.WaterVolume = Double.MinValue;
                    _empty.CalculateCloseVolume = Double.MinValue;
                    _empty.CalculateSalesVolume = Double.MinValue;
                    _empty.VarianceVolume = Double.MinValue;
                    _empty.Temperature = Double.MinValue;
                    _empty.ItemCode = Int32.MinValue;
                    _empty.GrossStick = Double.MinValue;
                    _empty.WaterStick = Double.MinValue;
                    _empty.NetStick = Double.MinValue;
                    _empty.CountingType = Int32.MinValue;
                    _empty.SavedOpenVolume = Double.MinValue;
                    _empty.ManualTankTempDeg = Double.MinValue;
                    _empty.ManualGrossStickcm = Double.MinValue;
                    _empty.ManualWaterVolumeLtr = Double.MinValue;
                    _empty.UserId = Int32.MinValue;
                    _empty.ManualQuantityOnhand = Double.MinValue;
                    _empty.ManagerInformativeIndicationCount = Double.MinValue;
                    _empty.RegionalManagerInformativeIndicationCount = Double.MinValue;
                    _empty.RegionalManageroverridingIndicationCount = Double.MinValue;
                    _empty.LastQty = Double.MinValue;
                    _empty.ItemCodeEx = null;
                    _empty.TANKATGVALID = null;
                    _empty.ManagerInformativeSet = null;
                    _empty.RegionalManagerOverridingSet = null;
                    _empty.Readingdate = null;
                    _empty.ReadingTime = null;
                    _empty.ActualCloseVolume15degrees = Double.MinValue;
                    _empty.CalculatedCloseVolume15degrees = Double.MinValue;
                    _empty.ActualOpenWeight = Double.MinValue;
                    _empty.CalculatedOpenWeight = Double.MinValue;
                    _empty.ActualCloseWeight = Double.MinValue;
                    _empty.CalculatedCloseWeight = Double.MinValue;
                    _empty.TankCapacity = Double.MinValue;
                    _empty.TransactionDate = MxConstants.DATETIME_NULL;
                }
                return _empty;
            }
        }
        /// <summary>
        /// Builds a new collection on each call, listing the 42 public properties by reflection in
        /// the same order as Items. Type.GetProperty returns null for a name it cannot find, so a
        /// mistyped or renamed entry adds a null instead of throwing. These strings are the only
        /// link to the properties, so renaming a property requires the same change here.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection properties = new PropertyInfoCollection();
            Type type = typeof(FuelTankReading);

            properties.Add(type.GetProperty("ShiftControlID"));
            properties.Add(type.GetProperty("TankID"));
            properties.Add(type.GetProperty("OpenVolume"));
            properties.Add(type.GetProperty("CloseVolume"));
            properties.Add(type.GetProperty("PureSalesVolume"));
            properties.Add(type.GetProperty("BlendedSalesVolume"));
            properties.Add(type.GetProperty("TotalSalesVolume"));
            properties.Add(type.GetProperty("DeliveryVolume"));
            properties.Add(type.GetProperty("WaterVolume"));
            properties.Add(type.GetProperty("CalculateCloseVolume"));
            properties.Add(type.GetProperty("CalculateSalesVolume"));
            properties.Add(type.GetProperty("VarianceVolume"));
            properties.Add(type.GetProperty("Temperature"));
            properties.Add(type.GetProperty("ItemCode"));
            properties.Add(type.GetProperty("GrossStick"));
            properties.Add(type.GetProperty("WaterStick"));
            properties.Add(type.GetProperty("NetStick"));
            properties.Add(type.GetProperty("CountingType"));
            properties.Add(type.GetProperty("SavedOpenVolume"));
            properties.Add(type.GetProperty("ManualTankTempDeg"));
            properties.Add(type.GetProperty("ManualGrossStickcm"));
            properties.Add(type.GetProperty("ManualWaterVolumeLtr"));
            properties.Add(type.GetProperty("UserId"));
            properties.Add(type.GetProperty("ManualQuantityOnhand"));
            properties.Add(type.GetProperty("ManagerInformativeIndicationCount"));
            properties.Add(type.GetProperty("RegionalManagerInformativeIndicationCount"));
            properties.Add(type.GetProperty("RegionalManageroverridingIndicationCount"));
            properties.Add(type.GetProperty("LastQty"));
            properties.Add(type.GetProperty("ItemCodeEx"));
            properties.Add(type.GetProperty("TANKATGVALID"));
            properties.Add(type.GetProperty("ManagerInformativeSet"));
            properties.Add(type.GetProperty("RegionalManagerOverridingSet"));
            properties.Add(type.GetProperty("Readingdate"));
            properties.Add(type.GetProperty("ReadingTime"));
            properties.Add(type.GetProperty("ActualCloseVolume15degrees"));
            properties.Add(type.GetProperty("CalculatedCloseVolume15degrees"));
            properties.Add(type.GetProperty("ActualOpenWeight"));
            properties.Add(type.GetProperty("CalculatedOpenWeight"));
            properties.Add(type.GetProperty("ActualCloseWeight"));
            properties.Add(type.GetProperty("CalculatedCloseWeight"));
            properties.Add(type.GetProperty("TankCapacity"));
            // TransactionDate comes last, matching its place at the end of Items and of the
            // parameter-list constructor.
            properties.Add(type.GetProperty("TransactionDate"));

            return properties;
        }
        /// <summary>
        /// Returns a freshly built copy of the PropertyInformation list. The reader and the general
        /// property list therefore use one set of names in one order.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }
    }
}
