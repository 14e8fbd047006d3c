/*
 * Holds one named parameter value for XML. Name is an MxParameterType element that is written only
 * when its Specified flag is set, and Value2 maps to an element named Value. MxParameterCollection
 * is the typed ArrayList of these, and its indexer casts each stored entry back to MxParameter.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.BusinessObjects.DORLEZA
{
	[XmlRoot(ElementName="MxParameter", IsNullable=false)]
	[Serializable]
	public class MxParameter
	{
		[XmlElement(ElementName="Name", IsNullable = false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public MxParameterType __Name;
		[XmlIgnore]
		public MxParameterType Name { get { return __Name; } set { __Name = value;__NameSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __NameSpecified;
		
		/// <summary>
		/// The C# member is Value2 but the XML element is Value. Renaming the property leaves the
		/// XML unchanged, while changing ElementName changes which element is read and written.
		/// </summary>
		[XmlElement(ElementName="Value", IsNullable = false, DataType="string")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public string __Value2;
		[XmlIgnore]
		public string Value2 { get { return __Value2; } set { __Value2 = value; } }
	}
	
	[Serializable]
	[EditorBrowsable(EditorBrowsableState.Advanced)]
	public class MxParameterCollection : ArrayList
	{
		public MxParameter Add(MxParameter obj)
		{
			base.Add(obj);
			return obj;
		}
		public MxParameter Add()
		{
			return Add(new MxParameter());
		}
		public void Insert(int index, MxParameter obj)
		{
			base.Insert(index, obj);
		}
		public void Remove(MxParameter obj)
		{
			base.Remove(obj);
		}
		public new MxParameter this[int index]
		{
			get
			{
				return (MxParameter)base[index];
			}
			set
			{
				base[index]=value;
			}
		}
	}
}
