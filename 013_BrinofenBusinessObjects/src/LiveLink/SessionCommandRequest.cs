/*
 * Carries one session command request row as an entity whose setters report changes, and builds
 * lists of these from a data reader. Values come in three ways: constructor arguments, the current
 * row of a reader, or a dictionary with the same keys that Items writes. The non-nullable int and
 * date fields fall back to Int32.MinValue and MxConstants.DATETIME_NULL, and Empty uses the same
 * values, so a row with no value for them is given what Empty holds. Every setter clears the
 * cached Items dictionary when its value changes.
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
    /// This object represents a SessionCommandRequest which is used as an Entity to represent a record within the SessionCommandRequest Reference Datatable.
    /// </summary>
    [Serializable()]
    public class SessionCommandRequest : EntityBase
    {
        #region Declarations

        /// <summary>
        /// Nullable, so the row ID can be null, while SessionCommandId below has no null and uses
        /// Int32.MinValue as its fallback.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Nullable<Int32> _sessionCommandRequestID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _sessionCommandId;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _machineID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _commandType;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _commandAction;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _commandText;

        /// <summary>
        /// Not nullable; MxConstants.DATETIME_NULL is the fallback in the reader, dictionary and
        /// Empty paths.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _dateAdded;

        /// <summary>
        /// Cached snapshot of all seven fields, keyed by property name; null means rebuild it on
        /// the next Items read.
        /// </summary>
        private Dictionary<string, object> _items;

        #endregion

        #region Properties

        public virtual Nullable<Int32> SessionCommandRequestID
        { 
            get 
            { 
                return _sessionCommandRequestID; 
            }
            set
            {
                // The Nullable comparison treats null and null as equal, so a repeated null
                // assignment raises no event and keeps the cache.
                if(_sessionCommandRequestID != value)
                {
                    _sessionCommandRequestID = value;
                    OnPropertyChanged("SessionCommandRequestID");
                    
                    // Without this, Items would go on returning the old ID after a change.
                    _items = null;
                }
            }
        } 

        public virtual Int32 SessionCommandId
        { 
            get 
            { 
                return _sessionCommandId; 
            }
            set
            {
                if(_sessionCommandId != value)
                {
                    _sessionCommandId = value;
                    OnPropertyChanged("SessionCommandId");
                    
                    _items = null;
                }
            }
        } 

        public virtual String MachineID
        { 
            get 
            { 
                return _machineID; 
            }
            set
            {
                // Strings compare by value, so assigning an equal but separate string instance
                // raises no event.
                if(_machineID != value)
                {
                    _machineID = value;
                    OnPropertyChanged("MachineID");
                    
                    _items = null;
                }
            }
        } 

        public virtual String CommandType
        { 
            get 
            { 
                return _commandType; 
            }
            set
            {
                if(_commandType != value)
                {
                    _commandType = value;
                    OnPropertyChanged("CommandType");
                    
                    _items = null;
                }
            }
        } 

        public virtual String CommandAction
        { 
            get 
            { 
                return _commandAction; 
            }
            set
            {
                if(_commandAction != value)
                {
                    _commandAction = value;
                    OnPropertyChanged("CommandAction");
                    
                    _items = null;
                }
            }
        } 

        public virtual String CommandText
        { 
            get 
            { 
                return _commandText; 
            }
            set
            {
                if(_commandText != value)
                {
                    _commandText = value;
                    OnPropertyChanged("CommandText");
                    
                    _items = null;
                }
            }
        } 

        public virtual DateTime DateAdded
        { 
            get 
            { 
                return _dateAdded; 
            }
            set
            {
                // DateTime equality compares ticks only, so the same instant with a different Kind
                // counts as unchanged and raises no event.
                if(_dateAdded != value)
                {
                    _dateAdded = value;
                    OnPropertyChanged("DateAdded");
                    
                    _items = null;
                }
            }
        }
        #endregion

        #region Constructors

        public SessionCommandRequest() : base()
        {
        }

        /// <summary>
        /// Fields are set directly, so no OnPropertyChanged fires here; _items is still null, so
        /// Items first shows these values.
        /// </summary>
        public SessionCommandRequest(
            Nullable<Int32> sessionCommandRequestID, 
            Int32 sessionCommandId, 
            String machineID, 
            String commandType, 
            String commandAction, 
            String commandText, 
            DateTime dateAdded)
            : this()
        {
            this._sessionCommandRequestID = sessionCommandRequestID;
            this._sessionCommandId = sessionCommandId;
            this._machineID = machineID;
            this._commandType = commandType;
            this._commandAction = commandAction;
            this._commandText = commandText;
            this._dateAdded = dateAdded;
        }

        /// <summary>
        /// Reads only the current row, so the caller must have called Read; each second argument is
        /// the fallback passed to the helper for that column.
        /// </summary>
        public SessionCommandRequest(IDataReader reader, bool closeAfterRead)
            : this()
        {
            this._sessionCommandRequestID = reader.TryGetValueFromReader<Nullable<Int32>>("SessionCommandRequestID", null);
            // Int32.MinValue is the same value Empty sets, so a row read with this fallback
            // matches Empty on this field.
            this._sessionCommandId = reader.TryGetValueFromReader<Int32>("SessionCommandId", Int32.MinValue);
            this._machineID = reader.TryGetValueFromReader<String>("MachineID", null);
            this._commandType = reader.TryGetValueFromReader<String>("CommandType", null);
            this._commandAction = reader.TryGetValueFromReader<String>("CommandAction", null);
            this._commandText = reader.TryGetValueFromReader<String>("CommandText", null);
            // The same DATETIME_NULL fallback that Empty assigns, so a request read this way and
            // Empty agree on DateAdded.
            this._dateAdded = reader.TryGetValueFromReader<DateTime>("DateAdded", MxConstants.DATETIME_NULL);
            // Close only when asked; the list constructor passes false so it can read further
            // rows.
            if(closeAfterRead)
                reader.Close();
        }

        /// <summary>
        /// Closes after this single row, so the reader's remaining rows are lost to this caller.
        /// </summary>
        public SessionCommandRequest(IDataReader reader)
            : this(reader, true)
        {
        }

        /// <summary>
        /// Uses the keys Items writes and the same fallbacks as the reader constructor, so both
        /// paths give the same result for a missing value.
        /// </summary>
        public SessionCommandRequest(IDictionary dictionary) :
            this()
        {
            this._sessionCommandRequestID = dictionary.TryGetValueFromDictionary<Nullable<Int32>>("SessionCommandRequestID", null);
            this._sessionCommandId = dictionary.TryGetValueFromDictionary<Int32>("SessionCommandId", Int32.MinValue);
            this._machineID = dictionary.TryGetValueFromDictionary<String>("MachineID", null);
            this._commandType = dictionary.TryGetValueFromDictionary<String>("CommandType", null);
            this._commandAction = dictionary.TryGetValueFromDictionary<String>("CommandAction", null);
            this._commandText = dictionary.TryGetValueFromDictionary<String>("CommandText", null);
            this._dateAdded = dictionary.TryGetValueFromDictionary<DateTime>("DateAdded", MxConstants.DATETIME_NULL);
        }

        #endregion

        #region Properties

        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Rebuilt on the first read after any setter changed a value; between changes
                // every read returns the same instance.
                if(_items == null)
                {
                    _items =  new Dictionary<string, object>();
        			
                    _items.Add("SessionCommandRequestID", _sessionCommandRequestID);
                    // The int and DateTime values are boxed into the dictionary as copies made
                    // when it was built, so a later setter clears the cache instead of updating
                    // it.
                    _items.Add("SessionCommandId", _sessionCommandId);
                    _items.Add("MachineID", _machineID);
                    _items.Add("CommandType", _commandType);
                    _items.Add("CommandAction", _commandAction);
                    _items.Add("CommandText", _commandText);
                    _items.Add("DateAdded", _dateAdded);
                }

                return _items;
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static SessionCommandRequest _empty;
        /// <summary>
        /// One shared object for all callers; a setter called through Empty changes what every
        /// later caller sees.
        /// </summary>
        public static SessionCommandRequest Empty
        {
            get
            {
                if(_empty == null)
                {
                    _empty = new SessionCommandRequest();
        			
                    // Null over null changes nothing on a new instance, so this assignment raises
                    // no event.
                    _empty.SessionCommandRequestID = null;
                    // The field starts at 0, so this assignment changes it and raises
                    // OnPropertyChanged on the shared instance while it is first built.
                    _empty.SessionCommandId = Int32.MinValue;
                    _empty.MachineID = null;
                    _empty.CommandType = null;
                    _empty.CommandAction = null;
                    _empty.CommandText = null;
                    // Raises an event only if DATETIME_NULL differs from the default DateTime the
                    // field starts with.
                    _empty.DateAdded = MxConstants.DATETIME_NULL;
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
                  
            Type objType = typeof(SessionCommandRequest);
            // The strings must match the property names, because GetProperty returns null for an
            // unknown name; keep them in step with the Items keys and the column names.
            properties.Add(objType.GetProperty("SessionCommandRequestID"));
            properties.Add(objType.GetProperty("SessionCommandId"));
            properties.Add(objType.GetProperty("MachineID"));
            properties.Add(objType.GetProperty("CommandType"));
            properties.Add(objType.GetProperty("CommandAction"));
            properties.Add(objType.GetProperty("CommandText"));
            properties.Add(objType.GetProperty("DateAdded"));

            return properties;
        } 
        /// <summary>
        /// Get the propertyinfo for each of the reader values for use in IDataReader based methods
        /// </summary>     
        public static PropertyInfoCollection ReaderPropertyInformation()
        {       
            // Same set as PropertyInformation, so the reader from CreateReader exposes all seven
            // properties.
            return PropertyInformation();
        }
    }

    [Serializable()]
    public class SessionCommandRequestList : ValidatableList<SessionCommandRequest>
    {
        public SessionCommandRequestList() : base()
        { }

        public SessionCommandRequestList(IEnumerable<SessionCommandRequest> collection)
            : base(collection)
        { }

        public SessionCommandRequestList(IDataReader reader, bool closeAfterRead) : base()
        {
            // Each Read moves to the next row before an entity is built; an empty result gives an
            // empty list.
            while(reader.Read())
            {
                // False keeps the reader open so the loop can go on.
                this.Add(new SessionCommandRequest(reader, false));
            }

            // Closes once at the end, if asked to and if the reader is still open.
            if(!reader.IsClosed && closeAfterRead)
                reader.Close();
        }

        public SessionCommandRequestList(IDataReader reader) : this(reader, true)
        { }

        /// <summary>
        /// This method basically converts this instance into a BusinesList<EntityBase>
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // A new list holding the same entity objects; adding to or removing from it leaves
            // this list alone.
            return new List<EntityBase>(this.ToArray());
        }

        /// <summary>
        /// This method creates a MxBusinessObjectDataReader from this instance and 
        /// its propertyinformation
        /// </summary>
        /// <returns>MxBusinessObjectDataReader</returns>
        public MxBusinessObjectDataReader<SessionCommandRequest> CreateReader() 
        { 
            // Pairs this list with the entity's reader property set.
            return new MxBusinessObjectDataReader<SessionCommandRequest>(this, SessionCommandRequest.ReaderPropertyInformation());
        }
    }
}
