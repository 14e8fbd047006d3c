/*
 * Describes a message made of an integer ID, a source, a type and an ordered list of commands,
 * laid out for XmlSerializer through public double-underscore fields. Each scalar property setter
 * also sets its Specified flag, so only values assigned through properties are written. MxCommands
 * wraps CommandCollection, an ArrayList of Command, and passes enumeration, adding, indexing,
 * counting and removal through to it. Both MxData.MxCommands and MxCommands.CommandCollection
 * build an empty instance on first read.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.BusinessObjects.DORLEZA
{
	[XmlRoot(ElementName="MxData", IsNullable=false)]
	[Serializable]
	public class MxData
	{
		[XmlElement(ElementName="MxMessageID", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __MxMessageID;
		[XmlIgnore]
		public int MxMessageID { get { return __MxMessageID; } set { __MxMessageID = value; __MxMessageIDSpecified = true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __MxMessageIDSpecified;
		
		/// <summary>
		/// The serializer skips this element while __MxSourceSpecified is false. After reading XML
		/// that contains the element, the serializer sets the flag to true itself.
		/// </summary>
		[XmlElement(ElementName="MxSource", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public MxCommandSource __MxSource;
		[XmlIgnore]
		public MxCommandSource MxSource { get { return __MxSource; } set { __MxSource = value; __MxSourceSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __MxSourceSpecified;
		
		[XmlElement(ElementName="MxType", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public MxCommandType __MxType;
		[XmlIgnore]
		public MxCommandType MxType { get { return __MxType; } set { __MxType = value; __MxTypeSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __MxTypeSpecified;
		
		/// <summary>
		/// Written as one MxCommands element whose Command children come from __CommandCollection.
		/// If the field is null, nothing is written.
		/// </summary>
		[XmlElement(Type=typeof(MxCommands), ElementName="MxCommands", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public MxCommands __MxCommands;
		[XmlIgnore]
		public MxCommands MxCommands { get { if (__MxCommands == null) { __MxCommands = new MxCommands(); } return __MxCommands; } set { __MxCommands = value; } }
	}
	
	[Serializable]
	[EditorBrowsable(EditorBrowsableState.Advanced)]
	public class CommandCollection : ArrayList
	{
		public Command Add(Command obj)
		{
			base.Add(obj);
			return obj;
		}
		public Command Add()
		{
			return Add(new Command());
		}
		public void Insert(int index, Command obj)
		{
			base.Insert(index, obj);
		}
		public void Remove(Command obj)
		{
			base.Remove(obj);
		}
		public new Command this[int index]
		{
			get
			{
				return (Command)base[index];
			}
			set
			{
				base[index]=value;
			}
		}
	}
	[XmlRoot(ElementName="MxCommands", IsNullable=false)]
	[Serializable]
	public class MxCommands
	{
		[XmlElement(Type=typeof(Command), ElementName="Command", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public CommandCollection __CommandCollection;
		/// <summary>
		/// DispId -4 marks this method as the COM enumerator member. C# foreach works over
		/// MxCommands through this method, even though the class implements no enumeration
		/// interface.
		/// </summary>
		[System.Runtime.InteropServices.DispId(-4)]
		public IEnumerator GetEnumerator()
		{
			return CommandCollection.GetEnumerator();
		}
		public Command Add(Command obj)
		{
			return CommandCollection.Add(obj);
		}
		[XmlIgnore]
		public Command this[int index]
		{
			get
			{
				return CommandCollection[index];
			}
		}
		[XmlIgnore]
		public int Count
		{
			get
			{
				return CommandCollection.Count;
			}
		}
		public void Clear()
		{
			CommandCollection.Clear();
		}
		/// <summary>
		/// Looks up the entry at index, then removes it by equality through ArrayList.Remove and
		/// returns it. An index outside 0 to Count-1 throws before anything is removed.
		/// </summary>
		public Command Remove(int index)
		{
			Command obj = CommandCollection[index];
			CommandCollection.Remove(obj);
			return obj;
		}
		public void Remove(object obj)
		{
			CommandCollection.Remove(obj);
		}
		[XmlIgnore]
		public CommandCollection CommandCollection { get { if (__CommandCollection == null) { __CommandCollection = new CommandCollection(); } return __CommandCollection; } set { __CommandCollection = value; } }
	}
}
