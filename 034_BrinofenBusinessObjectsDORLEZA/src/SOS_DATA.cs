/*
 * Holds one record of integer fields, an EVENT string and a DATETIME1 timestamp, exchanged as XML
 * under the SOS_DATA root. Every integer and the timestamp follow the Specified pattern: the
 * property setter stores the value and sets the matching flag, and XmlSerializer writes an element
 * only while that flag is true. When reading, the serializer sets the flag itself for each element
 * it finds. DATETIME1Utc is a second view of the same timestamp field that converts the time on
 * the way in and out.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.BusinessObjects.DORLEZA
{
	[XmlRoot(ElementName="SOS_DATA", IsNullable=false)]
	[Serializable]
	public class SOS_DATA
	{
		/// <summary>
		/// A 0 here is written only when __TICKETSpecified is true, so an unset ticket and a ticket
		/// of 0 can be told apart in the XML.
		/// </summary>
		[XmlElement(ElementName="TICKET", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __TICKET;
		[XmlIgnore]
		public int TICKET { get { return __TICKET; } set { __TICKET = value;__TICKETSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __TICKETSpecified;
		
		[XmlElement(ElementName="ORDER1", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __ORDER1;
		[XmlIgnore]
		public int ORDER1 { get { return __ORDER1; } set { __ORDER1 = value; __ORDER1Specified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __ORDER1Specified;
		
		[XmlElement(ElementName="QORDER1", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __QORDER1;
		[XmlIgnore]
		public int QORDER1 { get { return __QORDER1; } set { __QORDER1 = value; __QORDER1Specified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __QORDER1Specified;
		
		[XmlElement(ElementName="WINDOW1", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __WINDOW1;
		[XmlIgnore]
		public int WINDOW1 { get { return __WINDOW1; } set { __WINDOW1 = value;__WINDOW1Specified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __WINDOW1Specified;
		
		[XmlElement(ElementName="QWINDOW1", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __QWINDOW1;
		[XmlIgnore]
		public int QWINDOW1 { get { return __QWINDOW1; } set { __QWINDOW1 = value;__QWINDOW1Specified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __QWINDOW1Specified;
		
		[XmlElement(ElementName="WINDOW2", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __WINDOW2;
		[XmlIgnore]
		public int WINDOW2 { get { return __WINDOW2; } set { __WINDOW2 = value; __WINDOW2Specified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __WINDOW2Specified;
		
		[XmlElement(ElementName="GREET", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __GREET;
		[XmlIgnore]
		public int GREET { get { return __GREET; } set { __GREET = value;__GREETSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __GREETSpecified;
		
		[XmlElement(ElementName="AUX", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __AUX;
		[XmlIgnore]
		public int AUX { get { return __AUX; } set { __AUX = value; __AUXSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __AUXSpecified;
		
		/// <summary>
		/// EVENT has no Specified flag. A null string is left out of the output, and an empty
		/// string is written as an empty element.
		/// </summary>
		[XmlElement(ElementName="EVENT", IsNullable = false, DataType="string")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public string __EVENT;
		[XmlIgnore]
		public string EVENT { get { return __EVENT; } set { __EVENT = value; } }
		
		[XmlElement(ElementName="DATETIME1", IsNullable = false, DataType="dateTime")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public DateTime __DATETIME1;
		[XmlIgnore]
		public DateTime DATETIME1 { get { return __DATETIME1; } set { __DATETIME1 = value; __DATETIME1Specified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __DATETIME1Specified;
		
		/// <summary>
		/// The getter converts the stored time to UTC, and the setter converts the given time to
		/// local before storing it. On a machine at UTC+2, setting 10:00 UTC stores 12:00 local,
		/// and reading returns 10:00 again. The setter treats a value of Unspecified kind as UTC.
		/// </summary>
		[XmlIgnore]
		public DateTime DATETIME1Utc { get { return __DATETIME1.ToUniversalTime(); } set { __DATETIME1 = value.ToLocalTime(); __DATETIME1Specified = true; } }
		
		[XmlElement(ElementName="LANE", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __LANE;
		[XmlIgnore]
		public int LANE { get { return __LANE; } set { __LANE = value;__LANESpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __LANESpecified;
		
		[XmlElement(ElementName="DESTINATION", IsNullable = false, DataType="int")]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public int __DESTINATION;
		[XmlIgnore]
		public int DESTINATION { get { return __DESTINATION; } set { __DESTINATION = value; __DESTINATIONSpecified=true; } }
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool __DESTINATIONSpecified;
		/// <summary>
		/// Stamps DATETIME1 with the current local time but leaves __DATETIME1Specified false. The
		/// stamp is therefore not serialized unless the flag is set or the property is assigned.
		/// When XML without DATETIME1 is read, the stamp from construction remains.
		/// </summary>
		public SOS_DATA()
		{
			__DATETIME1 = DateTime.Now;
		}
	}
}
