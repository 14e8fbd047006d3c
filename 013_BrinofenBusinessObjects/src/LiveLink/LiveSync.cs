/*
 * Holds one live-sync record as an entity with eight backing fields. Each field has a property
 * whose setter raises OnPropertyChanged and drops the cached Items map, but only when the value
 * really changes. An instance is built from explicit values, from the current row of an
 * IDataReader, or from an IDictionary keyed by property name. The reader and dictionary paths use
 * the same fallback for each field that the shared Empty instance holds. Items and
 * PropertyInformation list the same eight properties in the same order. A new column therefore has
 * to be added to the fields, all three constructors, Items, Empty and PropertyInformation
 * together.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Reflection;
using System.Data;

using Brinofen.Common;

using RENVATEC.Utilities;
using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using Brinofen.Common.Collections;



namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// Description: Live sync record of an entity.
	/// </summary>
	[Serializable]
	public class LiveSync : EntityBase
	{
		#region State

		#region Private/Protected

		/// <summary>
		/// Nullable, so Empty and the reader and dictionary fallbacks can leave the key without a
		/// value, where the other numeric fields use a MinValue marker instead.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Nullable<int> _liveSyncID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int64 _entityID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _type;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int32 _headerID;

        /// <summary>
        /// Kept as a byte to match the tinyint column; its fallback and its Empty value are both 0.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Byte _synced;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _syncToken;

        /// <summary>
        /// Not nullable, so an absent value is held as MxConstants.DATETIME_NULL, unlike _updated,
        /// which can be null.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.DateTime _created;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<DateTime> _updated;

		/// <summary>
		/// Filled on first access to Empty and then shared by every caller of that property.
		/// </summary>
		[NonSerialized, DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static LiveSync _empty;

		/// <summary>
		/// Declared with new, so it hides the base member of the same name, and the getter and
		/// setters here work only with this field. Null means Items must rebuild the map on its
		/// next read.
		/// </summary>
		private new Dictionary<string, object> _items;
		#endregion

		#region Public/Protected Properties
		/// <summary>
		/// DB Column: liveSyncID Type: int(11)
		/// </summary>
		public virtual System.Nullable<int> LiveSyncID
		{
			get { return _liveSyncID; }
			set
			{
				// For a Nullable<int>, != compares HasValue and the value, so null to null, or 5
				// to 5, counts as unchanged. No event is raised and the cache is kept.
				if ((_liveSyncID != value))
				{
                    _liveSyncID = value;
                    OnPropertyChanged("LiveSyncID");
					// Without this reset, Items would go on returning the map built before the
					// change.
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: entityID Type: bigint(20)
		/// </summary>
		public virtual System.Int64 EntityID
		{
			get { return _entityID; }
			set
			{
				if ((_entityID != value))
				{
                    _entityID = value;
                    OnPropertyChanged("EntityID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: type Type: text(65535)
		/// </summary>
		public virtual System.String Type
		{
			get { return _type; }
			set
			{
				// string != compares contents, so assigning an equal string that is a different
				// instance is treated as no change.
				if ((_type != value))
				{
                    _type = value;
                    OnPropertyChanged("Type");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: headerID Type: int(11)
		/// </summary>
		public virtual System.Int32 HeaderID
		{
			get { return _headerID; }
			set
			{
				if ((_headerID != value))
				{
                    _headerID = value;
                    OnPropertyChanged("HeaderID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: Synced Type: tinyint(3)
		/// </summary>
		public virtual System.Byte Synced
		{
			get { return _synced; }
			set
			{
				if ((_synced != value))
				{
                    _synced = value;
                    OnPropertyChanged("Synced");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: syncToken Type: text(65535)
		/// </summary>
		public virtual System.String SyncToken
		{
			get { return _syncToken; }
			set
			{
				if ((_syncToken != value))
				{
                    _syncToken = value;
                    OnPropertyChanged("SyncToken");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: created Type: datetime(19)
		/// </summary>
		public virtual System.DateTime Created
		{
			get { return _created; }
			set
			{
				if ((_created != value))
				{
                    _created = value;
                    OnPropertyChanged("Created");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: updated Type: timestamp(19)
		/// </summary>
		public virtual System.Nullable<DateTime> Updated
		{
			get { return _updated; }
			set
			{
				if ((_updated != value))
				{
                    _updated = value;
                    OnPropertyChanged("Updated");
					_items = null;
				}
			}
		}
		#endregion

		#endregion

		#region Constructors

		/// <summary>
		/// Parameterless constructor.
		/// </summary>
		public LiveSync()
		{}

		/// <summary>
		/// All fields constructor.
		/// </summary>
		public LiveSync(System.Nullable<int> liveSyncID, System.Int64 entityID, System.String type, System.Int32 headerID, System.Byte synced, System.String syncToken, System.DateTime created, System.Nullable<DateTime> updated) : this()
		{
			// Writes the fields directly, bypassing the setters, so construction raises no change
			// notifications; _items is still null at this point.
			_liveSyncID = liveSyncID;
			_entityID = entityID;
			_type = type;
			_headerID = headerID;
			_synced = synced;
			_syncToken = syncToken;
			_created = created;
			_updated = updated;
        }

		/// <summary>
		/// IDataReader constructor.
		/// </summary>
		/// <param name="reader">IDataReader to construct from.</param>
		/// <param name="closeAfterRead">Whether or not to close IDataReader after read.</param>
		public LiveSync(IDataReader reader, bool closeAfterRead) : this()
		{
			// Reads only the row the reader already sits on, so the caller must have called Read
			// first. The third argument of each call is the same value Empty assigns to that
			// field: null, MinValue, 0 or MxConstants.DATETIME_NULL.
			_liveSyncID = DataHelper.TryGetValueFromReader<System.Nullable<int>>(reader, "LiveSyncID", (System.Nullable<int>)null);
			_entityID = DataHelper.TryGetValueFromReader<System.Int64>(reader, "EntityID", System.Int64.MinValue);
			_type = DataHelper.TryGetValueFromReader<System.String>(reader, "Type", (System.String)null);
			_headerID = DataHelper.TryGetValueFromReader<System.Int32>(reader, "HeaderID", System.Int32.MinValue);
			_synced = DataHelper.TryGetValueFromReader<System.Byte>(reader, "Synced", (System.Byte)0);
			_syncToken = DataHelper.TryGetValueFromReader<System.String>(reader, "SyncToken", (System.String)null);
			_created = DataHelper.TryGetValueFromReader<System.DateTime>(reader, "Created", MxConstants.DATETIME_NULL);
			_updated = DataHelper.TryGetValueFromReader<System.Nullable<DateTime>>(reader, "Updated", (System.Nullable<DateTime>)null);
			// True suits a single-row result. LiveSyncList passes false so the same reader can
			// move on to the next row.
			if(closeAfterRead)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// IDataReader constructor.
		/// </summary>
		public LiveSync(IDataReader reader) : this(reader, true)
		{}

        /// <summary>
        /// Constructor from an IDictionary.
        /// </summary>
        /// <param name="dictionary">IDictionary to construct from.</param>
        public LiveSync(System.Collections.IDictionary dictionary) : this()
		{
			// Uses the same key names that Items produces, one key per field.
			_liveSyncID = DataHelper.TryGetValueFromDictionary<System.Nullable<int>>(dictionary, "LiveSyncID", (System.Nullable<int>)null);
			_entityID = DataHelper.TryGetValueFromDictionary<System.Int64>(dictionary, "EntityID", System.Int64.MinValue);
			_type = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "Type", (System.String)null);
			_headerID = DataHelper.TryGetValueFromDictionary<System.Int32>(dictionary, "HeaderID", System.Int32.MinValue);
			_synced = DataHelper.TryGetValueFromDictionary<System.Byte>(dictionary, "Synced", (System.Byte)0);
			_syncToken = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "SyncToken", (System.String)null);
			_created = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "Created", MxConstants.DATETIME_NULL);
			_updated = DataHelper.TryGetValueFromDictionary<System.Nullable<DateTime>>(dictionary, "Updated", (System.Nullable<DateTime>)null);
		}
		#endregion
		
		#region Business Object stuff
		/// <summary>
		/// Used for enumerating over object properties.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built once and reused until a setter sets _items to null. The map holds the
				// values as they were when it was built, with value types boxed.
				if(_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("LiveSyncID", _liveSyncID);
					_items.Add("EntityID", _entityID);
					_items.Add("Type", _type);
					_items.Add("HeaderID", _headerID);
					_items.Add("Synced", _synced);
					_items.Add("SyncToken", _syncToken);
					_items.Add("Created", _created);
					_items.Add("Updated", _updated);
				}

				return _items;
			}
		}

		/// <summary>
		/// Returns an empty LiveSync.
		/// </summary>
		public static LiveSync Empty
		{
			get
			{
				// Created only once; later calls return that same object, so a change made through
				// Empty is seen by every caller.
				if(_empty == null)
				{
					_empty = new LiveSync();
					// Assigned through the setters. On a fresh object, values that already equal
					// the defaults raise no event: null LiveSyncID, null Type, 0 Synced, null
					// SyncToken and null Updated. EntityID changing from 0 to Int64.MinValue does
					// raise one.
					_empty.LiveSyncID = (System.Nullable<int>)null;
					_empty.EntityID = System.Int64.MinValue;
					_empty.Type = null;
					_empty.HeaderID = System.Int32.MinValue;
					_empty.Synced = (System.Byte)0;
					_empty.SyncToken = null;
					_empty.Created = MxConstants.DATETIME_NULL;
					_empty.Updated = (System.Nullable<DateTime>)null;
				}

				return _empty;
			}
		}

		/// <summary>
		/// Static method that returns a PropertyInfoCollection that describes the
		/// property information of this business object.
		/// </summary>
		/// <returns>PropertyInfoCollection</returns>
		public static PropertyInfoCollection PropertyInformation()
		{
			PropertyInfoCollection retVal = new PropertyInfoCollection();

			// The names and their order match Items. GetProperty returns null for a name that no
			// longer exists, so a renamed property must be renamed here too.
			Type t = typeof(LiveSync);
			retVal.Add(t.GetProperty("LiveSyncID"));
			retVal.Add(t.GetProperty("EntityID"));
			retVal.Add(t.GetProperty("Type"));
			retVal.Add(t.GetProperty("HeaderID"));
			retVal.Add(t.GetProperty("Synced"));
			retVal.Add(t.GetProperty("SyncToken"));
			retVal.Add(t.GetProperty("Created"));
			retVal.Add(t.GetProperty("Updated"));

			return retVal;
		}

		/// <summary>
		/// Static method that returns a PropertyInfoCollection that describes the
		/// reader property information of this business object.
		/// </summary>
		/// <returns>PropertyInfoCollection</returns>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// Reader columns are exactly these public properties, so LiveSyncList.CreateReader
			// exposes the same eight values.
			return PropertyInformation();
		}
		#endregion
	}
}
