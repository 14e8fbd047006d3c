using System;
using System.Collections.ObjectModel;

namespace Brinofen.BusinessObjects
{
	/// <summary>
	/// Only one instance is allowed per property, and derived properties do not inherit it.
	/// SetupPropertyDependencies reads only the first instance found.
	/// </summary>
	[AttributeUsage( AttributeTargets.Property, Inherited = false, AllowMultiple = false )]
	public class DependsOnAttribute : Attribute
	{
		#region Fields

		Collection<string> _dependsOn;
		string _propertyName;

		#endregion


		#region Properties

		public string PropertyName
		{
			get{ return _propertyName; }
			set{ _propertyName = value; }
		}

		#endregion

		/// <summary>
		/// When called with no arguments, params passes an empty array, so DependsOn becomes an
		/// empty collection. It stays null only when null is passed explicitly.
		/// </summary>
		public DependsOnAttribute( params string[] dependsOn )
		{
			if( dependsOn != null )
			{
				_dependsOn = new Collection<string>();
				foreach( string dependedOn in dependsOn )
					_dependsOn.Add( dependedOn );
			}
		}

		public Collection<string> DependsOn
		{
			get { return _dependsOn; }
			set { _dependsOn = value; }
		}

	}
}
