/*
 * Holds one store register's row as an entity whose setters report changes, and loads lists of
 * such rows from a data reader. The reader and dictionary constructors fall back to
 * Int32.MinValue, Int64.MinValue, null or MxConstants.DATETIME_NULL for each field, and Empty
 * holds exactly those values. Every setter raises OnPropertyChanged and clears the cached Items
 * dictionary when its value changes. PropertyInformation gives the property set that CreateReader
 * uses to read a StoreList back out as a data reader.
 */
using System;
using System.Data;
using System.Collections;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Collections.Generic;
using System.Xml.Serialization;

using RENVATEC.Utilities;

using Brinofen.Common;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// This object represents a Store which is used as an Entity to represent a record within the Store Reference Datatable.
    /// </summary>
    [Serializable()]
    public class Store : EntityBase
    {
        #region Declarations

        /// <summary>
        /// Not nullable; Int32.MinValue is both the fallback when reading and the value Empty
        /// holds.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _storeID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _registerID;

        /// <summary>
        /// 64-bit, with Int64.MinValue as the fallback and as Empty's value.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int64 _uniqueIDCount;

        /// <summary>
        /// Kept as a string, not a DateTime, so it gets string equality and a null fallback.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _lastDate;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int64 _lastTransaction;

        /// <summary>
        /// MxConstants.DATETIME_NULL is the fallback and the value in Empty.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _lastAwake;

        /// <summary>
        /// Cached snapshot of the six fields by property name; null means the next Items read
        /// rebuilds it.
        /// </summary>
        private Dictionary<string, object> _items;

        #endregion

        #region Properties

        public virtual Int32 StoreID
        { 
            get 
            { 
                return _storeID; 
            }
            set
            {
                // Setting the value the field already holds raises no event and keeps the cache.
                if(_storeID != value)
                {
                    _storeID = value;
                    OnPropertyChanged("StoreID");
                    
                    // Clearing here makes the next Items read pick up the new StoreID.
                    _items = null;
                }
            }
        } 

        public virtual Int32 RegisterID
        { 
            get 
            { 
                return _registerID; 
            }
            set
            {
                if(_registerID != value)
                {
                    _registerID = value;
                    OnPropertyChanged("RegisterID");
                    
                    _items = null;
                }
            }
        } 

        public virtual Int64 UniqueIDCount
        { 
            get 
            { 
                return _uniqueIDCount; 
            }
            set
            {
                if(_uniqueIDCount != value)
                {
                    _uniqueIDCount = value;
                    OnPropertyChanged("UniqueIDCount");
                    
                    _items = null;
                }
            }
        } 

        public virtual String LastDate
        { 
            get 
            { 
                return _lastDate; 
            }
            set
            {
                // String != compares contents, so an equal string raises no event.
                if(_lastDate != value)
                {
                    _lastDate = value;
                    OnPropertyChanged("LastDate");
                    
                    _items = null;
                }
            }
        } 

        public virtual Int64 LastTransaction
        { 
            get 
            { 
                return _lastTransaction; 
            }
            set
            {
                if(_lastTransaction != value)
                {
                    _lastTransaction = value;
                    OnPropertyChanged("LastTransaction");
                    
                    _items = null;
                }
            }
        } 

        public virtual DateTime LastAwake
        { 
            get 
            { 
                return _lastAwake; 
            }
            set
            {
                // DateTime equality compares ticks only; the same instant with another Kind is
                // treated as unchanged.
                if(_lastAwake != value)
                {
                    _lastAwake = value;
                    OnPropertyChanged("LastAwake");
                    
                    _items = null;
                }
            }
        }
        #endregion

        #region Constructors

        public Store() : base()
        {
        }

        /// <summary>
        /// Writes the fields directly, so no OnPropertyChanged fires; Items is still unbuilt and
        /// first shows these values.
        /// </summary>
        public Store(
            Int32 storeID, 
            Int32 registerID, 
            Int64 uniqueIDCount, 
            String lastDate, 
            Int64 lastTransaction, 
            DateTime lastAwake)
            : this()
        {
            this._storeID = storeID;
            this._registerID = registerID;
            this._uniqueIDCount = uniqueIDCount;
            this._lastDate = lastDate;
            this._lastTransaction = lastTransaction;
            this._lastAwake = lastAwake;
        }

        /// <summary>
        /// Reads the reader's current row, so Read must have been called first; each second
        /// argument is the helper's fallback, matching Empty's values.
        /// </summary>
        public Store(IDataReader reader, bool closeAfterRead)
            : this()
        {
            this._storeID = reader.TryGetValueFromReader<Int32>("StoreID", Int32.MinValue);
            this._registerID = reader.TryGetValueFromReader<Int32>("RegisterID", Int32.MinValue);
            this._uniqueIDCount = reader.TryGetValueFromReader<Int64>("UniqueIDCount", Int64.MinValue);
            this._lastDate = reader.TryGetValueFromReader<String>("LastDate", null);
            this._lastTransaction = reader.TryGetValueFromReader<Int64>("LastTransaction", Int64.MinValue);
            this._lastAwake = reader.TryGetValueFromReader<DateTime>("LastAwake", MxConstants.DATETIME_NULL);
            // Only closes on request; StoreList passes false so it can read more rows.
            if(closeAfterRead)
                reader.Close();
        }

        /// <summary>
        /// Closes after one row, so later rows of the reader are lost to this caller.
        /// </summary>
        public Store(IDataReader reader)
            : this(reader, true)
        {
        }

        /// <summary>
        /// Same keys as Items writes and the same fallbacks as the reader constructor.
        /// </summary>
        public Store(IDictionary dictionary) :
            this()
        {
            this._storeID = dictionary.TryGetValueFromDictionary<Int32>("StoreID", Int32.MinValue);
            this._registerID = dictionary.TryGetValueFromDictionary<Int32>("RegisterID", Int32.MinValue);
            this._uniqueIDCount = dictionary.TryGetValueFromDictionary<Int64>("UniqueIDCount", Int64.MinValue);
            this._lastDate = dictionary.TryGetValueFromDictionary<String>("LastDate", null);
            this._lastTransaction = dictionary.TryGetValueFromDictionary<Int64>("LastTransaction", Int64.MinValue);
            this._lastAwake = dictionary.TryGetValueFromDictionary<DateTime>("LastAwake", MxConstants.DATETIME_NULL);
        }

        #endregion

        #region Properties

        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built on the first read after a change; the ints, longs and DateTime are boxed
                // as copies made at that time.
                if(_items == null)
                {
                    _items =  new Dictionary<string, object>();
        			
                    _items.Add("StoreID", _storeID);
                    _items.Add("RegisterID", _registerID);
                    _items.Add("UniqueIDCount", _uniqueIDCount);
                    _items.Add("LastDate", _lastDate);
                    _items.Add("LastTransaction", _lastTransaction);
                    _items.Add("LastAwake", _lastAwake);
                }

                // Between changes every read returns this same instance, and a caller's edits to
                // it don't reach the fields.
                return _items;
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static Store _empty;
        /// <summary>
        /// Shared by all callers; any setter called through Empty changes it for every later
        /// caller.
        /// </summary>
        public static Store Empty
        {
            get
            {
                if(_empty == null)
                {
                    _empty = new Store();
        			
                    // The field starts at 0, so setting Int32.MinValue changes it and raises
                    // OnPropertyChanged while the instance is first built; the same holds for the
                    // other MinValue assignments.
                    _empty.StoreID = Int32.MinValue;
                    _empty.RegisterID = Int32.MinValue;
                    _empty.UniqueIDCount = Int64.MinValue;
                    // Null over null changes nothing, so no event is raised.
                    _empty.LastDate = null;
                    _empty.LastTransaction = Int64.MinValue;
                    // Raises an event only if DATETIME_NULL differs from the default DateTime the
                    // field starts with.
                    _empty.LastAwake = MxConstants.DATETIME_NULL;
                }

                return _empty;
            }
        } 

        #endregion

        /// <summary>
        /// Get the propertyinfo for each entity field property
        /// </summary>     
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection properties = new PropertyInfoCollection();
                  
            Type objType = typeof(Store);
            // GetProperty returns null for a name that doesn't exist, so these strings must track
            // the property names, the Items keys and the column names.
            properties.Add(objType.GetProperty("StoreID"));
            properties.Add(objType.GetProperty("RegisterID"));
            properties.Add(objType.GetProperty("UniqueIDCount"));
            properties.Add(objType.GetProperty("LastDate"));
            properties.Add(objType.GetProperty("LastTransaction"));
            properties.Add(objType.GetProperty("LastAwake"));

            return properties;
        } 
        /// <summary>
        /// Get the propertyinfo for each of the reader values for use in IDataReader based methods
        /// </summary>     
        public static PropertyInfoCollection ReaderPropertyInformation()
        {       
            // Identical to PropertyInformation, so the reader exposes all six properties.
            return PropertyInformation();
        }
    }

    [Serializable()]
    public class StoreList : ValidatableList<Store>
    {
        public StoreList() : base()
        { }

        public StoreList(IEnumerable<Store> collection)
            : base(collection)
        { }

        public StoreList(IDataReader reader, bool closeAfterRead) : base()
        {
            // Each Read moves to the next row before a Store is built; an empty result gives an
            // empty list.
            while(reader.Read())
            {
                // False keeps the reader open between rows.
                this.Add(new Store(reader, false));
            }

            // Closes once at the end if asked to and if the reader is still open.
            if(!reader.IsClosed && closeAfterRead)
                reader.Close();
        }

        public StoreList(IDataReader reader) : this(reader, true)
        { }

        /// <summary>
        /// This method basically converts this instance into a BusinesList<EntityBase>
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // A separate list holding the same Store objects.
            return new List<EntityBase>(this.ToArray());
        }

        /// <summary>
        /// This method creates a MxBusinessObjectDataReader from this instance and 
        /// its propertyinformation
        /// </summary>
        /// <returns>MxBusinessObjectDataReader</returns>
        public MxBusinessObjectDataReader<Store> CreateReader() 
        { 
            // Pairs this list with Store's reader property set.
            return new MxBusinessObjectDataReader<Store>(this, Store.ReaderPropertyInformation());
        }
    }
}
