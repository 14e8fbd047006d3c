/*
 * Models a screen for XML: each Screen carries start and end display times plus flat runs of Cell
 * and Items elements. Items holds one Fields element, and Fields wraps a FieldCollection whose
 * entries are written as repeated Field elements. CellCollection, MessageCollection,
 * FieldCollection and ItemsCollection are typed ArrayLists that cast entries back when indexed.
 * The collection properties and Items.Fields build an empty instance when first read, so they
 * return null only if null was assigned.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.BusinessObjects.DORLEZA
{
	[XmlType(TypeName="Screen")]
	[XmlRoot()]
	[Serializable]
	public class Screen
	{
		[XmlElement(ElementName="StartDisplayTime", IsNullable = false, DataType="dateTime")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public DateTime __StartDisplayTime;
		[XmlIgnore]
		public DateTime StartDisplayTime { get { return __StartDisplayTime; } set { __StartDisplayTime = value; __StartDisplayTimeSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __StartDisplayTimeSpecified;
		
		/// <summary>
		/// The getter converts the stored local time to UTC. The setter converts the given time
		/// back to local and sets the Specified flag, so the time is serialized.
		/// </summary>
		[XmlIgnore]
		public DateTime StartDisplayTimeUtc { get { return __StartDisplayTime.ToUniversalTime(); } set { __StartDisplayTime = value.ToLocalTime(); __StartDisplayTimeSpecified = true; } }
		
		[XmlElement(ElementName="EndDisplayTime", IsNullable = false, DataType="dateTime")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public DateTime __EndDisplayTime;
		[XmlIgnore]
		public DateTime EndDisplayTime { get { return __EndDisplayTime; } set { __EndDisplayTime = value; __EndDisplayTimeSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __EndDisplayTimeSpecified;
		
		[XmlIgnore]
		public DateTime EndDisplayTimeUtc { get { return __EndDisplayTime.ToUniversalTime(); } set { __EndDisplayTime = value.ToLocalTime(); __EndDisplayTimeSpecified = true; } }
		
		/// <summary>
		/// Each entry becomes its own Cell element directly under Screen, with no wrapping element.
		/// An empty or null collection writes no Cell elements.
		/// </summary>
		[XmlElement(Type=typeof(Cell), ElementName="Cell", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public CellCollection __CellCollection;
		[XmlIgnore]
		public CellCollection CellCollection { get { if (__CellCollection == null) { __CellCollection = new CellCollection(); } return __CellCollection; } set { __CellCollection = value; } }
		
		[XmlElement(Type=typeof(Items), ElementName="Items", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public ItemsCollection __ItemsCollection;
		[XmlIgnore]
		public ItemsCollection ItemsCollection { get { if (__ItemsCollection == null) { __ItemsCollection = new ItemsCollection(); } return __ItemsCollection; } set { __ItemsCollection = value; } }
		/// <summary>
		/// Both times start at the current local time with their Specified flags false. A new
		/// Screen therefore writes neither time until a property assigns one.
		/// </summary>
		public Screen()
		{
			__StartDisplayTime = DateTime.Now;
			__EndDisplayTime = DateTime.Now;
		}
	}
	
	[Serializable]
	[EditorBrowsable(EditorBrowsableState.Advanced)]
	public class CellCollection : ArrayList
	{
		public Cell Add(Cell obj)
		{
			base.Add(obj);
			return obj;
		}
		public Cell Add()
		{
			return Add(new Cell());
		}
		public void Insert(int index, Cell obj)
		{
			base.Insert(index, obj);
		}
		public void Remove(Cell obj)
		{
			base.Remove(obj);
		}
		public new Cell this[int index]
		{
			get
			{
				return (Cell)base[index];
			}
			set
			{
				base[index]=value;
			}
		}
	}
	
	[Serializable]
	[EditorBrowsable(EditorBrowsableState.Advanced)]
	public class MessageCollection : ArrayList
	{
		/// <summary>
		/// Adds the string and returns the same one. The indexer getter throws InvalidCastException
		/// if a non-string entry was added through the inherited ArrayList.Add.
		/// </summary>
		public string Add(string obj)
		{
			base.Add(obj);
			return obj;
		}
		public void Insert(int index, string obj)
		{
			base.Insert(index, obj);
		}
		public void Remove(string obj)
		{
			base.Remove(obj);
		}
		public new string this[int index]
		{
			get
			{
				return (string)base[index];
			}
			set
			{
				base[index]=value;
			}
		}
	}
	
	[Serializable]
	[EditorBrowsable(EditorBrowsableState.Advanced)]
	public class FieldCollection : ArrayList
	{
		public Field Add(Field obj)
		{
			base.Add(obj);
			return obj;
		}
		/// <summary>
		/// Creates a Field with its parameterless constructor, appends it and returns it for the
		/// caller to fill in.
		/// </summary>
		public Field Add()
		{
			return Add(new Field());
		}
		public void Insert(int index, Field obj)
		{
			base.Insert(index, obj);
		}
		public void Remove(Field obj)
		{
			base.Remove(obj);
		}
		public new Field this[int index]
		{
			get
			{
				return (Field)base[index];
			}
			set
			{
				base[index]=value;
			}
		}
	}
	
	[Serializable]
	[EditorBrowsable(EditorBrowsableState.Advanced)]
	public class ItemsCollection : ArrayList
	{
		public Items Add(Items obj)
		{
			base.Add(obj);
			return obj;
		}
		public Items Add()
		{
			return Add(new Items());
		}
		public void Insert(int index, Items obj)
		{
			base.Insert(index, obj);
		}
		public void Remove(Items obj)
		{
			base.Remove(obj);
		}
		public new Items this[int index]
		{
			get
			{
				return (Items)base[index];
			}
			set
			{
				base[index]=value;
			}
		}
	}
	[XmlType(TypeName="Items")]
	[XmlRoot()]
	[Serializable]
	public class Items
	{
		/// <summary>
		/// Each Items has a single Fields element. The property creates it on first read, so
		/// entries added through Items.Fields.Add end up in the serialized field list.
		/// </summary>
		[XmlElement(Type=typeof(Fields), ElementName="Fields", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public Fields __Fields;
		[XmlIgnore]
		public Fields Fields { get { if (__Fields == null) { __Fields = new Fields(); } return __Fields; } set { __Fields = value; } }
	}
	[XmlType(TypeName="Fields")]
	[XmlRoot()]
	[Serializable]
	public class Fields
	{
		[XmlElement(Type=typeof(Field), ElementName="Field", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public FieldCollection __FieldCollection;
		/// <summary>
		/// As in MxCommands, DispId -4 exposes this method to COM as the enumerator, and foreach
		/// works through this method alone.
		/// </summary>
		[System.Runtime.InteropServices.DispId(-4)]
		public IEnumerator GetEnumerator()
		{
			return FieldCollection.GetEnumerator();
		}
		public Field Add(Field obj)
		{
			return FieldCollection.Add(obj);
		}
		[XmlIgnore]
		public Field this[int index]
		{
			get
			{
				return FieldCollection[index];
			}
		}
		[XmlIgnore]
		public int Count
		{
			get
			{
				return FieldCollection.Count;
			}
		}
		public void Clear()
		{
			FieldCollection.Clear();
		}
		/// <summary>
		/// Takes the entry at index and removes it by equality. An index outside 0 to Count-1
		/// throws ArgumentOutOfRangeException from the indexer before anything is removed.
		/// </summary>
		public Field Remove(int index)
		{
			Field obj = FieldCollection[index];
			FieldCollection.Remove(obj);
			return obj;
		}
		public void Remove(object obj)
		{
			FieldCollection.Remove(obj);
		}
		[XmlIgnore]
		public FieldCollection FieldCollection { get { if (__FieldCollection == null) { __FieldCollection = new FieldCollection(); } return __FieldCollection; } set { __FieldCollection = value; } }
	}
}
