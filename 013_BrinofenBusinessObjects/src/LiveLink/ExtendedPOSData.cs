/*
 * Holds one record of ten values, built from explicit arguments, an IDataReader, an IDictionary
 * keyed by column name, or another instance. The reader and dictionary constructors read each
 * field with a sentinel fallback passed to DataHelper: long.MinValue, int.MinValue,
 * MxConstants.DATETIME_NULL or null. Empty is a shared instance holding exactly those sentinels.
 * Items exposes the fields as a name-to-value map that is built on first read and then cached. A
 * setter that changes a value raises OnPropertyChanged and drops the cache, so the next read
 * rebuilds it. PropertyInformation lists the same ten properties through reflection, in the same
 * order.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using System.Collections;
using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using System.Collections.Generic;
using RENVATEC.Utilities;
using System.Xml.Serialization;

namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// Marked serializable for runtime serialization. The DebuggerBrowsable Never attributes below
	/// hide each backing field from debugger variable windows, so only the properties show there.
	/// </summary>
	[Serializable()]


	
	public class ExtendedPOSData: EntityBase
	{
		#region Fields

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long _extendedPOSId;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _actionTypeId;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _entityId;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long _pOSTransactionId;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _businessDay;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _transactionDate;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _dateAdded;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _pOSData;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _synced;


		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _syncToken;
		
		/// <summary>
		/// Shared instance behind Empty, created on first access and then returned to every caller,
		/// so changing its properties changes it for all of them.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static ExtendedPOSData _empty = null;

		/// <summary>
		/// Cache behind Items, where null means it must be rebuilt from the fields; setters reset
		/// it to null whenever a value changes.
		/// </summary>
		private Dictionary<string, object> _items;

		#endregion
		
		#region Constructors
		/// <summary>
		/// Leaves every field at its language default: 0 for the numbers, default(DateTime) for the
		/// dates and null for the strings.
		/// </summary>
		public ExtendedPOSData(): base()
		{
		}


		/// <summary>
		/// Assigns the fields directly rather than through the setters, so no OnPropertyChanged is
		/// raised while building.
		/// </summary>
		public ExtendedPOSData( long extendedPOSId, int actionTypeId, int entityId, long pOSTransactionId, DateTime businessDay, DateTime transactionDate, DateTime dateAdded, string pOSData, int synced, string syncToken ) : this()
		{
			this._extendedPOSId = extendedPOSId;

			this._actionTypeId = actionTypeId;

			this._entityId = entityId;

			this._pOSTransactionId = pOSTransactionId;

			this._businessDay = businessDay;

			this._transactionDate = transactionDate;

			this._dateAdded = dateAdded;

			this._pOSData = pOSData;

			this._synced = synced;

			this._syncToken = syncToken;
		}

		/// <summary>
		/// Each column is looked up under a name equal to its property name, with that field's
		/// sentinel as the fallback; the reader stays open unless closeAfterRead is true.
		/// </summary>
		public ExtendedPOSData( IDataReader reader, bool closeAfterRead ) : this()
		{
			
			this._extendedPOSId = DataHelper.TryGetValueFromReader<long>( reader, "ExtendedPOSId", long.MinValue );

			this._actionTypeId = DataHelper.TryGetValueFromReader<int>( reader, "ActionTypeId", int.MinValue );

			this._entityId = DataHelper.TryGetValueFromReader<int>( reader, "EntityId", int.MinValue );

			this._pOSTransactionId = DataHelper.TryGetValueFromReader<long>( reader, "POSTransactionId", long.MinValue );

			this._businessDay = DataHelper.TryGetValueFromReader<DateTime>( reader, "BusinessDay", MxConstants.DATETIME_NULL );

			this._transactionDate = DataHelper.TryGetValueFromReader<DateTime>( reader, "TransactionDate", MxConstants.DATETIME_NULL );

			this._dateAdded = DataHelper.TryGetValueFromReader<DateTime>( reader, "DateAdded", MxConstants.DATETIME_NULL );

			this._pOSData = DataHelper.TryGetValueFromReader<string>( reader, "POSData", null );

			this._synced = DataHelper.TryGetValueFromReader<int>( reader, "Synced", int.MinValue );

			this._syncToken = DataHelper.TryGetValueFromReader<string>( reader, "SyncToken", null );
			
			// Closing here ends the reader for the caller too, so pass false when more records
			// will be read from the same reader.
			if( closeAfterRead )
			{
				reader.Close();
			}
		}

		/// <summary>
		/// Always closes the reader once the fields are read; use the two-argument form to keep it
		/// open.
		/// </summary>
		public ExtendedPOSData( IDataReader reader ) :
			this( reader, true )
		{
		}
		
		/// <summary>
		/// Uses the same key names and sentinels as the reader constructor, so one set of column
		/// names drives both paths, and nothing is closed afterward.
		/// </summary>
		public ExtendedPOSData(IDictionary dictionary) : this()
		{
			_extendedPOSId = DataHelper.TryGetValueFromDictionary<long>( dictionary, "ExtendedPOSId", long.MinValue );

			this._actionTypeId = DataHelper.TryGetValueFromDictionary<int>( dictionary, "ActionTypeId", int.MinValue );

			this._entityId = DataHelper.TryGetValueFromDictionary<int>( dictionary, "EntityId", int.MinValue );

			this._pOSTransactionId = DataHelper.TryGetValueFromDictionary<long>( dictionary, "POSTransactionId", long.MinValue );

			this._businessDay = DataHelper.TryGetValueFromDictionary<DateTime>( dictionary, "BusinessDay", MxConstants.DATETIME_NULL );

			this._transactionDate = DataHelper.TryGetValueFromDictionary<DateTime>( dictionary, "TransactionDate", MxConstants.DATETIME_NULL );

			this._dateAdded = DataHelper.TryGetValueFromDictionary<DateTime>( dictionary, "DateAdded", MxConstants.DATETIME_NULL );

			this._pOSData = DataHelper.TryGetValueFromDictionary<string>( dictionary, "POSData", null );

			this._synced = DataHelper.TryGetValueFromDictionary<int>( dictionary, "Synced", int.MinValue );

			this._syncToken = DataHelper.TryGetValueFromDictionary<string>( dictionary, "SyncToken", null );
		}

		/// <summary>
		/// Copies through the property setters, so each value that differs from the fresh default
		/// raises OnPropertyChanged. For example, copying ExtendedPOSId 42 raises it, while a
		/// source POSData of null raises nothing. source must not be null.
		/// </summary>
		public ExtendedPOSData( ExtendedPOSData source ) : this()
		{
			ExtendedPOSId = source.ExtendedPOSId;
			ActionTypeId = source.ActionTypeId;
			EntityId = source.EntityId;
			POSTransactionId = source.POSTransactionId;
			BusinessDay = source.BusinessDay;
			TransactionDate = source.TransactionDate;
			DateAdded = source.DateAdded;
			POSData = source.POSData;
			Synced = source.Synced;
			SyncToken = source.SyncToken;
		}
		#endregion

		#region Properties

		/// <summary>
		/// XmlIgnore keeps this map out of XML serialization. Keys equal the property names, and
		/// each value is the field's value when the map was built, with numbers and dates boxed.
		/// The map is therefore stale after a change unless _items is cleared, which the setters
		/// do.
		/// </summary>
		[XmlIgnoreAttribute()]
		public override Dictionary<string, object> Items
		{
			get 
			{
				// Built only when absent, and later reads return the same dictionary until a
				// setter nulls it; each key is added once, since Dictionary.Add throws on a
				// repeated key.
				if(_items == null)
				{
					_items = new Dictionary<string, object>();


					_items.Add( "ExtendedPOSId", _extendedPOSId );


					_items.Add( "ActionTypeId", _actionTypeId );


					_items.Add( "EntityId", _entityId );


					_items.Add( "POSTransactionId", _pOSTransactionId );


					_items.Add( "BusinessDay", _businessDay );


					_items.Add( "TransactionDate", _transactionDate );


					_items.Add( "DateAdded", _dateAdded );


					_items.Add( "POSData", _pOSData );


					_items.Add( "Synced", _synced );


					_items.Add( "SyncToken", _syncToken );
				}
				return _items;
			}
		}

		public virtual long ExtendedPOSId
        {
            get
            {
                return _extendedPOSId;
            }
            set
            {
                // The field is a long, so the null tests never hold and only a differing value
                // gets through, which then raises the change and drops the Items cache. Setting 5
                // when the field already holds 5 does nothing.
                if ( ( _extendedPOSId == null && value != null ) || ( value != null && !this._extendedPOSId.Equals( value ) || ( value == null && this._extendedPOSId != null ) ) )
                {
                    _extendedPOSId = value;
                    OnPropertyChanged( "ExtendedPOSId" );
					_items = null;
                }
            }
			
        }

		public virtual int ActionTypeId
        {
            get
            {
                return _actionTypeId;
            }
            set
            {
                if ( ( _actionTypeId == null && value != null ) || ( value != null && !this._actionTypeId.Equals( value ) || ( value == null && this._actionTypeId != null ) ) )
                {
                    _actionTypeId = value;
                    OnPropertyChanged( "ActionTypeId" );
					_items = null;
                }
            }
			
        }

		public virtual int EntityId
        {
            get
            {
                return _entityId;
            }
            set
            {
                if ( ( _entityId == null && value != null ) || ( value != null && !this._entityId.Equals( value ) || ( value == null && this._entityId != null ) ) )
                {
                    _entityId = value;
                    OnPropertyChanged( "EntityId" );
					_items = null;
                }
            }
			
        }

		public virtual long POSTransactionId
        {
            get
            {
                return _pOSTransactionId;
            }
            set
            {
                if ( ( _pOSTransactionId == null && value != null ) || ( value != null && !this._pOSTransactionId.Equals( value ) || ( value == null && this._pOSTransactionId != null ) ) )
                {
                    _pOSTransactionId = value;
                    OnPropertyChanged( "POSTransactionId" );
					_items = null;
                }
            }
			
        }

		public virtual DateTime BusinessDay
        {
            get
            {
                return _businessDay;
            }
            set
            {
                // DateTime.Equals compares ticks only, so two dates that differ only in Kind count
                // as equal here and raise no change.
                if ( ( _businessDay == null && value != null ) || ( value != null && !this._businessDay.Equals( value ) || ( value == null && this._businessDay != null ) ) )
                {
                    _businessDay = value;
                    OnPropertyChanged( "BusinessDay" );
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
                if ( ( _transactionDate == null && value != null ) || ( value != null && !this._transactionDate.Equals( value ) || ( value == null && this._transactionDate != null ) ) )
                {
                    _transactionDate = value;
                    OnPropertyChanged( "TransactionDate" );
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
                if ( ( _dateAdded == null && value != null ) || ( value != null && !this._dateAdded.Equals( value ) || ( value == null && this._dateAdded != null ) ) )
                {
                    _dateAdded = value;
                    OnPropertyChanged( "DateAdded" );
					_items = null;
                }
            }
			
        }

		public virtual string POSData
        {
            get
            {
                return _pOSData;
            }
            set
            {
                // Short-circuiting makes this test null-aware. null to "a" passes on the first
                // test, "a" to "b" on the second and "a" to null on the third. null to null passes
                // none, so no event fires.
                if ( ( _pOSData == null && value != null ) || ( value != null && !this._pOSData.Equals( value ) || ( value == null && this._pOSData != null ) ) )
                {
                    _pOSData = value;
                    OnPropertyChanged( "POSData" );
					_items = null;
                }
            }
			
        }

		public virtual int Synced
        {
            get
            {
                return _synced;
            }
            set
            {
                if ( ( _synced == null && value != null ) || ( value != null && !this._synced.Equals( value ) || ( value == null && this._synced != null ) ) )
                {
                    _synced = value;
                    OnPropertyChanged( "Synced" );
					_items = null;
                }
            }
			
        }

		public virtual string SyncToken
        {
            get
            {
                return _syncToken;
            }
            set
            {
                // Same null-aware test as POSData, and string equality is ordinal and
                // case-sensitive, so "abc" to "ABC" counts as a change.
                if ( ( _syncToken == null && value != null ) || ( value != null && !this._syncToken.Equals( value ) || ( value == null && this._syncToken != null ) ) )
                {
                    _syncToken = value;
                    OnPropertyChanged( "SyncToken" );
					_items = null;
                }
            }
			
        }

		#region Static Properties
		#endregion
		/// <summary>
		/// Filled once through the setters. Each numeric sentinel differs from the fresh zero and
		/// so raises a change notification, while the two null strings match their null fields and
		/// raise none.
		/// </summary>
		public static ExtendedPOSData Empty
		{
			get
			{
				if(_empty == null)
				{
					_empty = new ExtendedPOSData();
					_empty.ExtendedPOSId = long.MinValue;
					_empty.ActionTypeId = int.MinValue;
					_empty.EntityId = int.MinValue;
					_empty.POSTransactionId = long.MinValue;
					_empty.BusinessDay = MxConstants.DATETIME_NULL;
					_empty.TransactionDate = MxConstants.DATETIME_NULL;
					_empty.DateAdded = MxConstants.DATETIME_NULL;
					_empty.POSData = null;
					_empty.Synced = int.MinValue;
					_empty.SyncToken = null;
				}
				return _empty;
			}
		}
		#endregion
		#region Enums 
		/// <summary>
		/// Members carry explicit numbers, so reordering or inserting members does not change the
		/// integer behind an existing one.
		/// </summary>
		public enum ActionTypeEnum
		{
			[EnumClassName( "FutureOrder" )]
			FutureOrder = 1,
			[EnumClassName( "UserFingerprint" )]
			UserFingerprint = 2,
		}

		/// <summary>
		/// Numbered 0 to 5 with UnSynced as 0, so default(EnumSyncStatus) reads as UnSynced.
		/// </summary>
		public enum EnumSyncStatus
		{
			[EnumDescription( "UnSynced" )]
			UnSynced = 0,
			[EnumDescription( "Synced" )]
			Synced = 1,
			[EnumDescription( "DataError" )]
			DataError = 2,
			[EnumDescription( "InvalidEntity" )]
			InvalidEntity = 3,
			[EnumDescription( "InterfaceNotImplemented" )]
			InterfaceNotImplemented = 4,
			[EnumDescription( "UnknownError" )]
			UnknownError = 5,
		}
		#endregion
		#region other support properties
		#endregion
		#region Methods
		/// <summary>
		/// Builds a fresh collection on each call by looking the ten properties up by name, in the
		/// same order as the Items keys. Type.GetProperty returns null for a name that matches no
		/// public property, so a renamed property must be renamed here too.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			PropertyInfoCollection pic = new PropertyInfoCollection();
			System.Type type = ( typeof( ExtendedPOSData ) );
			pic.Add( type.GetProperty( "ExtendedPOSId" ) );
						
			
			pic.Add( type.GetProperty( "ActionTypeId" ) );
						
			
			pic.Add( type.GetProperty( "EntityId" ) );
						
			
			pic.Add( type.GetProperty( "POSTransactionId" ) );
						
			
			pic.Add( type.GetProperty( "BusinessDay" ) );
						
			
			pic.Add( type.GetProperty( "TransactionDate" ) );
						
			
			pic.Add( type.GetProperty( "DateAdded" ) );
						
			
			pic.Add( type.GetProperty( "POSData" ) );
						
			
			pic.Add( type.GetProperty( "Synced" ) );
						
			
			pic.Add( type.GetProperty( "SyncToken" ) );
						
			
			return pic;
		}

		/// <summary>
		/// Returns the same list as PropertyInformation, matching the reader constructor, which
		/// reads every property under its own name.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			return ExtendedPOSData.PropertyInformation();
		}
		#endregion
	}
}
