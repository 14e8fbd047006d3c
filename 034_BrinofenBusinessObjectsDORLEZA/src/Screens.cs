/*
 * Holds a template name and path together with a list of screens, exchanged as XML under the
 * Screens root. TemplateName and TemplatePath are strings that are left out when null. The screens
 * are written as repeated Screen elements straight from __ScreenCollection, which the
 * ScreenCollection property creates empty on first read.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.BusinessObjects.DORLEZA
{
	[XmlRoot(ElementName="Screens", IsNullable=false)]
	[Serializable]
	public class Screens
	{
		[XmlElement(ElementName="TemplateName", IsNullable = false, DataType="string")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public string __TemplateName;
		[XmlIgnore]
		public string TemplateName { get { return __TemplateName; } set { __TemplateName = value; } }
		
		[XmlElement(ElementName="TemplatePath", IsNullable = false, DataType="string")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public string __TemplatePath;
		[XmlIgnore]
		public string TemplatePath { get { return __TemplatePath; } set { __TemplatePath = value; } }
		
		[XmlElement(Type=typeof(Screen), ElementName="Screen", IsNullable=false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public ScreenCollection __ScreenCollection;
		[XmlIgnore]
		public ScreenCollection ScreenCollection { get { if (__ScreenCollection == null) { __ScreenCollection = new ScreenCollection(); } return __ScreenCollection; } set { __ScreenCollection = value; } }
	}
	
	[Serializable]
	[EditorBrowsable(EditorBrowsableState.Advanced)]
	public class ScreenCollection : ArrayList
	{
		public Screen Add(Screen obj)
		{
			base.Add(obj);
			return obj;
		}
		/// <summary>
		/// Builds a new Screen, appends it and returns it. The Screen constructor sets both display
		/// times to now without marking them specified.
		/// </summary>
		public Screen Add()
		{
			return Add(new Screen());
		}
		public void Insert(int index, Screen obj)
		{
			base.Insert(index, obj);
		}
		public void Remove(Screen obj)
		{
			base.Remove(obj);
		}
		/// <summary>
		/// Hides the ArrayList indexer with a Screen-typed one. The getter's cast throws
		/// InvalidCastException for an entry that is not a Screen.
		/// </summary>
		public new Screen this[int index]
		{
			get
			{
				return (Screen)base[index];
			}
			set
			{
				base[index]=value;
			}
		}
	}
}
