/*
 * Groups a sales header record, its list of sale records, a transaction type and a refund flag
 * into one entity. The constructors fill these from arguments, from the current row of a data
 * reader or from a dictionary, writing the fields directly. The property setters raise a change
 * notification instead. Items is a cached name-to-value dictionary of the same four values, and
 * any setter that changes a value drops the cache so the next read rebuilds it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    [Serializable]
    public class SaleTransaction : EntityBase
    {
        #region Fields
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private SalesMainRecord _header;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private SalesMainRecordList _recordList;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MxDEMType _type;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private bool _refund;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static SaleTransaction _empty = null;
        #endregion

        #region Properties
        public virtual SalesMainRecord Header
        {
            get { return _header; }
            set
            {
                // Acts only on a real change: null to non-null, non-null to null, or a non-null
                // value that is not Equal to the current one. Assigning the same value raises
                // nothing and keeps the Items cache.
                if ((_header == null && value != null) || (value != null && !_header.Equals(value) || (value == null && _header != null)))
                {
                    _header = value;
                    OnPropertyChanged("Header");
                    // Clearing the cache after the change makes the next Items read show the new
                    // header instead of the old one.
                    _items = null;
                }
            }
        }

        public virtual SalesMainRecordList RecordList
        {
            get { return _recordList; }
            set
            {
                if ((_recordList == null && value != null) || (value != null && !_recordList.Equals(value) || (value == null && _recordList != null)))
                {
                    _recordList = value;
                    OnPropertyChanged("RecordList");
                    _items = null;
                }
            }
        }

        public virtual MxDEMType Type
        {
            get { return _type; }
            set
            {
                if ((_type == null && value != null) || (value != null && !_type.Equals(value) || (value == null && _type != null)))
                {
                    _type = value;
                    OnPropertyChanged("Type");
                    _items = null;
                }
            }
        }

        public virtual bool Refund
        {
            get { return _refund; }
            set
            {
                if ((_refund == null && value != null) || (value != null && !_refund.Equals(value) || (value == null && _refund != null)))
                {
                    _refund = value;
                    OnPropertyChanged("Refund");
                    _items = null;
                }
            }
        }
        #endregion

        #region Constructors
        public SaleTransaction()
        {
        }

        /// <summary>
        /// Assigns the fields directly, so no change notification is raised; Items is not built yet
        /// at this point.
        /// </summary>
        public SaleTransaction(SalesMainRecord header, SalesMainRecordList recordList, MxDEMType type, bool refund)
            : this()
        {
            _header = header;
            _recordList = recordList;
            _type = type;
            _refund = refund;
        }

        public SaleTransaction(IDataReader reader, bool closeAfterRead)
            : this()
        {
            // Reads the current row only, so the reader must already be positioned on it because
            // Read is never called here. The third argument of each call is the default handed to
            // DataHelper: null for the two records, Sale for Type and false for Refund.
            _header = DataHelper.TryGetValueFromReader<SalesMainRecord>(reader, "Header", null);
            _recordList = DataHelper.TryGetValueFromReader<SalesMainRecordList>(reader, "RecordList", null);
            _type = DataHelper.TryGetValueFromReader<MxDEMType>(reader, "Type", MxDEMType.Sale);
            _refund = DataHelper.TryGetValueFromReader<bool>(reader, "Refund", false);

            // Unlike the list constructors, this closes the reader without checking IsClosed
            // first.
            if (closeAfterRead)
            {
                reader.Close();
            }
        }

        public SaleTransaction(IDataReader reader) : this(reader, true)
        {
        }

        public SaleTransaction(IDictionary dictionary)
            : this()
        {
            // Uses the same four keys and defaults as the reader constructor, but looks them up in
            // the dictionary.
            _header = DataHelper.TryGetValueFromDictionary<SalesMainRecord>(dictionary, "Header", null);
            _recordList = DataHelper.TryGetValueFromDictionary<SalesMainRecordList>(dictionary, "RecordList", null);
            _type = DataHelper.TryGetValueFromDictionary<MxDEMType>(dictionary, "Type", MxDEMType.Sale);
            _refund = DataHelper.TryGetValueFromDictionary<bool>(dictionary, "Refund", false);
        }
        #endregion

        #region Override methods
        private Dictionary<string, object> _items;
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built from the current fields on first access; its keys match the property names
                // that PropertyInformation looks up.
                if (_items == null)
                {
                    _items = new Dictionary<string, object>();
                    _items.Add("Header", _header);
                    _items.Add("RecordList", _recordList);
                    _items.Add("Type", _type);
                    _items.Add("Refund", _refund);
                }
                return _items;
            }
        }
        #endregion

        #region Static methods
        public static SaleTransaction Empty
        {
            get
            {
                // Created once and then returned to every caller, so any change made through it is
                // seen by all users of Empty. On a fresh instance, setting Header and RecordList
                // to null changes nothing and raises no notification.
                if (_empty == null)
                {
                    _empty = new SaleTransaction();
                    
                    _empty.Header = null;
                    _empty.RecordList = null;
                    _empty.Type = MxDEMType.Sale;
                    _empty.Refund = false;
                }
                return _empty;
            }
        }

        public static PropertyInfoCollection PropertyInformation()
        {
            // Each call builds a new collection by reflection, holding the four properties in a
            // fixed order: Header, RecordList, Type, Refund.
            PropertyInfoCollection list = new PropertyInfoCollection();
            Type entityType = typeof(SaleTransaction);

            list.Add(entityType.GetProperty("Header")); 
            list.Add(entityType.GetProperty("RecordList")); 
            list.Add(entityType.GetProperty("Type")); 
            list.Add(entityType.GetProperty("Refund")); 

            return list;
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            // Returns a new collection with the same four properties as PropertyInformation.
            return PropertyInformation();
        }
        #endregion


    }
}
