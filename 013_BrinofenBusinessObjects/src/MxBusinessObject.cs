using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.BusinessObjects;

namespace Brinofen.BusinessObjects
{
	/// <summary>
	/// base class for all business objects (Entity, CMBackOfficeEntitys, etc...)
	/// </summary>
	[Serializable()]
	public abstract class MxBusinessObject
	{
		#region Fields

		/// <summary>
		/// Holds the map most recently built by SetupPropertyDependencies. Each type's own map
		/// is kept in _propertyDependenciesByType.
		/// </summary>
		static Dictionary<string, List<string>> _propertyDependencies;

		static readonly Dictionary<Type, Dictionary<string, List<string>>> _propertyDependenciesByType = new Dictionary<Type, Dictionary<string, List<string>>>();

		#endregion


		#region Properties

		[XmlIgnoreAttribute()]
		public virtual Dictionary<string, object> Items
		{
			// Derived types must override Items before == is used. With this null default, the
			// equality loop throws a NullReferenceException.
			get { return null; }
		}

		#endregion


		#region Constructors

		/// <summary>
		/// Empty Contructor
		/// </summary>
		public MxBusinessObject()
		{
		}

		/// <summary>
		/// Constructor that initializes itself from an IDictionary
		/// </summary>
		/// <remarks>Makes for more consistent code since we don't have to know what stuff comes from where. 
		/// If from an IDataReader, we can do a MxBusniessObject( (IDictionary)reader ). Lets this use shorter constructors
		/// instead of having to mention fields all over teh place.</remarks>
		public MxBusinessObject( System.Collections.IDictionary values )
		{
			//
			// no required implementation till now, since SET for derived entity 
			// takes care of value assignment 
            //
    	}

		#endregion


		#region Operators

		/// <summary>
		/// The == override
		/// </summary>
		public static bool operator == ( MxBusinessObject a, MxBusinessObject b )
		{
			// The casts to object force reference comparison. Without them, the null checks would
			// call this operator again and recurse.
			if( ( (object)a ) == null && ( (object)b ) == null )
			{
				return true;
			}

			if( ( (object)a ) == null || ( (object)b ) == null )
			{
				return false;
			}

			// The key sets must match: same count, and every key of a present in b.
			if( a.Items.Count != b.Items.Count )
			{
				return false;
			}
			foreach( string key in a.Items.Keys )
			{
				if( !b.Items.ContainsKey( key ) )
				{
					return false;
				}
				// A key that is null on both sides counts as equal. A key that is null on only one
				// side makes the objects unequal.
				if( a.Items[key] != null || b.Items[key] != null )
				{
					if( a.Items[key] == null )
					{
						return false;
					}

					if( b.Items[key] == null )
					{
						return false;
					}

					if( !a.Items[key].Equals( b.Items[key] ) )
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// The != override
		/// </summary>
		public static bool operator != ( MxBusinessObject a, MxBusinessObject b )
		{
			return !( a == b );
		}


		#endregion


		#region Property dependency

		/// <summary>
		/// Gets the related properties to the provided one.
		/// </summary>
		/// <param name="type">Represent the type of the entity collecting the dependencies. Tipycally should be typeof(Entity)</param>
		protected static Dictionary<string, List<string>> PropertyDependencies( Type type )
		{
			// The map is built once per type and kept for later calls with that type.
			lock( _propertyDependenciesByType )
			{
				Dictionary<string, List<string>> deps;
				if( !_propertyDependenciesByType.TryGetValue( type, out deps ) )
				{
					SetupPropertyDependencies( type );
					deps = _propertyDependencies;
					_propertyDependenciesByType.Add( type, deps );
				}
				return deps;
			}
		}

		private static void SetupPropertyDependencies( Type type )
		{
			// The map goes from a depended-on name to the properties that depend on it. For
			// example, if Total has [DependsOn("Price","Qty")], the map holds Price→[Total] and
			// Qty→[Total].
			_propertyDependencies = new Dictionary<string, List<string>>();

			foreach( PropertyInfo pi in type.GetProperties( BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic ) )
			{
				object[] d = pi.GetCustomAttributes( typeof( DependsOnAttribute ), true );
				if( d.Length > 0 )
				{
					// Passing null to the attribute leaves DependsOn null, and this foreach then
					// throws.
					foreach( string s in ( (DependsOnAttribute)d[0] ).DependsOn )
					{
						if( !_propertyDependencies.ContainsKey( s ) )
						{
							_propertyDependencies.Add( s, new List<string>() );
						}
						_propertyDependencies[s].Add( pi.Name );
					}

				}
			}
		}

		#endregion
	}

	
}
