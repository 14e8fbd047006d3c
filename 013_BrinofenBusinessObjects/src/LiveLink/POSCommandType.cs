/*
 * Turns one command-type row from a data reader or a dictionary into an entity that reports its
 * changes, and turns a reader's rows into a list of such entities. Each setter stores a changed
 * value, raises OnPropertyChanged with the property name and clears the cached Items dictionary,
 * so the next Items read rebuilds it. The list reads rows until the reader ends, then can hand its
 * entities on as an EntityBase list or as a reader built over the entity's property set.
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
    /// This object represents a POSCommandType which is used as an Entity to represent a record within the POSCommandType Reference Datatable.
    /// </summary>
    [Serializable()]
    public class POSCommandType : EntityBase
    {
        #region Declarations

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Nullable<Int16> _pOSCommandTypeID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _type;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _description;

        /// <summary>
        /// Cached name-to-value snapshot of the three fields; null means the next Items read must
        /// rebuild it.
        /// </summary>
        private Dictionary<string, object> _items;

        #endregion

        #region Properties

        public virtual Nullable<Int16> POSCommandTypeID
        { 
            get 
            { 
                return _pOSCommandTypeID; 
            }
            set
            {
                // With Nullable, null compared with null counts as equal, so assigning null to a
                // null ID raises no event and keeps the cache.
                if(_pOSCommandTypeID != value)
                {
                    _pOSCommandTypeID = value;
                    OnPropertyChanged("POSCommandTypeID");
                    
                    // Clearing here keeps Items in step with the fields; without it Items would go
                    // on returning the old ID.
                    _items = null;
                }
            }
        } 

        public virtual String Type
        { 
            get 
            { 
                return _type; 
            }
            set
            {
                if(_type != value)
                {
                    _type = value;
                    OnPropertyChanged("Type");
                    
                    _items = null;
                }
            }
        } 

        public virtual String Description
        { 
            get 
            { 
                return _description; 
            }
            set
            {
                if(_description != value)
                {
                    _description = value;
                    OnPropertyChanged("Description");
                    
                    _items = null;
                }
            }
        }
        #endregion

        #region Constructors

        public POSCommandType() : base()
        {
        }

        /// <summary>
        /// Writes the fields directly, so no OnPropertyChanged fires; _items is still null, so the
        /// first Items read picks these values up.
        /// </summary>
        public POSCommandType(
            Nullable<Int16> pOSCommandTypeID, 
            String type, 
            String description)
            : this()
        {
            this._pOSCommandTypeID = pOSCommandTypeID;
            this._type = type;
            this._description = description;
        }

        /// <summary>
        /// Reads only the row the reader is already on, so the caller must have called Read first;
        /// the null given with each column name is the fallback handed to the helper.
        /// </summary>
        public POSCommandType(IDataReader reader, bool closeAfterRead)
            : this()
        {
            this._pOSCommandTypeID = reader.TryGetValueFromReader<Nullable<Int16>>("POSCommandTypeID", null);
            this._type = reader.TryGetValueFromReader<String>("Type", null);
            this._description = reader.TryGetValueFromReader<String>("Description", null);
            if(closeAfterRead)
                reader.Close();
        }

        /// <summary>
        /// Closes the reader after this one row, so no later row can be read from it.
        /// </summary>
        public POSCommandType(IDataReader reader)
            : this(reader, true)
        {
        }

        /// <summary>
        /// Looks up the same keys that Items writes, so an Items dictionary can be fed back in
        /// here.
        /// </summary>
        public POSCommandType(IDictionary dictionary) :
            this()
        {
            this._pOSCommandTypeID = dictionary.TryGetValueFromDictionary<Nullable<Int16>>("POSCommandTypeID", null);
            this._type = dictionary.TryGetValueFromDictionary<String>("Type", null);
            this._description = dictionary.TryGetValueFromDictionary<String>("Description", null);
        }

        #endregion

        #region Properties

        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built on the first read after construction or after a setter changed a value;
                // later reads return the same instance, and edits a caller makes to it never reach
                // the fields.
                if(_items == null)
                {
                    _items =  new Dictionary<string, object>();
        			
                    _items.Add("POSCommandTypeID", _pOSCommandTypeID);
                    _items.Add("Type", _type);
                    _items.Add("Description", _description);
                }

                return _items;
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static POSCommandType _empty;
        /// <summary>
        /// One object shared by every caller, so a setter called through any reference to Empty
        /// changes it for all. Its fields start null, so these null assignments change nothing and
        /// raise no event.
        /// </summary>
        public static POSCommandType Empty
        {
            get
            {
                if(_empty == null)
                {
                    _empty = new POSCommandType();
        			
                    _empty.POSCommandTypeID = null;
                    _empty.Type = null;
                    _empty.Description = null;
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
                  
            // Type here names System.Type, not the string property called Type, because a
            // declaration's type position looks up only types.
            Type objType = typeof(POSCommandType);
            // GetProperty returns null for a name that doesn't exist, so renaming a property means
            // changing these strings, the Items keys and the reader and dictionary column names
            // together.
            properties.Add(objType.GetProperty("POSCommandTypeID"));
            properties.Add(objType.GetProperty("Type"));
            properties.Add(objType.GetProperty("Description"));

            return properties;
        } 
        /// <summary>
        /// Get the propertyinfo for each of the reader values for use in IDataReader based methods
        /// </summary>     
        public static PropertyInfoCollection ReaderPropertyInformation()
        {       
            // The reader property set is the entity property set, so CreateReader exposes the same
            // three properties.
            return PropertyInformation();
        }
    }

    [Serializable()]
    public class POSCommandTypeList : ValidatableList<POSCommandType>
    {
        public POSCommandTypeList() : base()
        { }

        public POSCommandTypeList(IEnumerable<POSCommandType> collection)
            : base(collection)
        { }

        public POSCommandTypeList(IDataReader reader, bool closeAfterRead) : base()
        {
            // Read moves to the next row before each entity is built; an empty result adds
            // nothing.
            while(reader.Read())
            {
                // False keeps the reader open; true would make the entity close it after the first
                // row.
                this.Add(new POSCommandType(reader, false));
            }

            // Closes once after the last row, if asked to; the IsClosed check skips a reader that
            // is already closed.
            if(!reader.IsClosed && closeAfterRead)
                reader.Close();
        }

        public POSCommandTypeList(IDataReader reader) : this(reader, true)
        { }

        /// <summary>
        /// This method basically converts this instance into a BusinesList<EntityBase>
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // The List constructor copies the elements, so adding to or removing from the result
            // leaves this list alone, though both hold the same entity objects.
            return new List<EntityBase>(this.ToArray());
        }

        /// <summary>
        /// This method creates a MxBusinessObjectDataReader from this instance and 
        /// its propertyinformation
        /// </summary>
        /// <returns>MxBusinessObjectDataReader</returns>
        public MxBusinessObjectDataReader<POSCommandType> CreateReader() 
        { 
            return new MxBusinessObjectDataReader<POSCommandType>(this, POSCommandType.ReaderPropertyInformation());
        }
    }
}
