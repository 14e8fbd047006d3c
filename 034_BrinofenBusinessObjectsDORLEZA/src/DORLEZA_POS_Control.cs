/*
 * Builds, parses and prints two XML messages: a command with a command type, target, type string
 * and a list of named parameters, and a data payload that carries either inline text as CDATA or a
 * file path, plus an apply date. Callers use the static Create methods and then set further
 * properties. ToString passes the object to POSControl.FormatXML for compact output, and Parse
 * passes XML to POSControl.DeserializeData. In both classes the [XmlIgnore] properties are the
 * code-facing API, while the public double-underscore fields carry the element names that the
 * serializer reads and writes.
 */
using System;
using System.Xml.Serialization;

namespace Brinofen.BusinessObjects.DORLEZA
{
    [System.Xml.Serialization.XmlRootAttribute(ElementName="LiveLinkPOSCommand", IsNullable=false)]
    [Serializable]
    public class LiveLinkPOSCommand
    {
        /// <summary>
        /// Pattern for every date this namespace's LiveLink messages write: four-digit year, month
        /// and day joined by dashes, then 24-hour time to the second, so 3 PM appears as 15.
        /// </summary>
        private const string _dateTimeFormat = "yyyy-MM-dd HH:mm:ss";

        [XmlIgnore]
        public MxCommandType CommandType
        {
            get
            {
                return this.__CommandType;
            }
            set
            {
                this.__CommandType = value;
            }
        }

        /// <summary>
        /// Exposed so that LiveLinkPOSCommandData.Create formats ApplyDate with exactly the same
        /// pattern.
        /// </summary>
        public static string DateTimeFormat
        {
            get
            {
                return _dateTimeFormat;
            }
        }

        /// <summary>
        /// Sets only the command type; Target, Type and the parameters stay unset, and unset
        /// strings are left out of the XML until they are assigned.
        /// </summary>
        public static LiveLinkPOSCommand Create(MxCommandType type)
        {
            LiveLinkPOSCommand current = new LiveLinkPOSCommand();
            current.CommandType = type;
            return current;
        }

        /// <summary>
        /// Formats the date with the shared pattern and sends it as a string parameter. No format
        /// provider is passed, so the current culture applies.
        /// </summary>
        public void AddParameter(MxParameterType name, DateTime value)
        {
            this.AddParameter(name, value.ToString(_dateTimeFormat));
        }

        /// <summary>
        /// Appends and never replaces, so adding the same name twice gives two parameters with that
        /// name. The collection getter creates the list on first use, so this never starts from
        /// null.
        /// </summary>
        public void AddParameter(MxParameterType name, string value)
        {
            MxParameter parameter = new MxParameter();
            parameter.Name = name;
            parameter.Value2 = value;
            this.MxParameterCollection.Add(parameter);
        }
        /// <summary>
        /// Throws InvalidOperationException when the XML is malformed or its root element is not
        /// LiveLinkPOSCommand, because the serializer is built for this type.
        /// </summary>
        public static LiveLinkPOSCommand Parse(string xml)
        {
            return POSControl.DeserializeData<LiveLinkPOSCommand>(xml);
        }
        /// <summary>
        /// Passes omitXmlDeclaration true and indent false, so the result is one line with no
        /// '&lt;?xml' header.
        /// </summary>
        public override string ToString()
        {
            return POSControl.FormatXML<LiveLinkPOSCommand>(this, true, false);
        }
        [XmlIgnore]
        public string Target
        {
            get
            {
                return this.__Target;
            }
            set
            {
                this.__Target = value;
            }
        }

        [XmlIgnore]
        public string Type
        {
            get
            {
                return this.__Type;
            }
            set
            {
                this.__Type = value;
            }
        }

        /// <summary>
        /// Never returns null: the first read stores a new empty collection in the serialized
        /// field, so even a read-only access changes that field.
        /// </summary>
        [XmlIgnore]
        public MxParameterCollection MxParameterCollection
        {
            get
            {
                if ((this.__MxParameterCollection == null))
                {
                    this.__MxParameterCollection = new MxParameterCollection();
                }
                return this.__MxParameterCollection;
            }
            set
            {
                this.__MxParameterCollection = value;
            }
        }

        /// <summary>
        /// A value-type field, so it is always written, using its default value when nothing was
        /// assigned.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CommandType", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public MxCommandType __CommandType;
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Target", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Target;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Type", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Type;
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(MxParameter), ElementName="MxParameter", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public MxParameterCollection __MxParameterCollection;
    }

    /// <summary>
    /// Which of Options, FilePath and Data appear in the XML depends on the Create overload that
    /// built the object, because each unset string is omitted.
    /// </summary>
    [System.Xml.Serialization.XmlRootAttribute(ElementName="LiveLinkPOSCommandData", IsNullable=false)]
    [Serializable]
    public class LiveLinkPOSCommandData
    {
        [XmlIgnore]
        private string _data;

        [XmlIgnore]
        public string CData
        {
            get
            {
                return this._data;
            }
            set
            {
                this._data = value;
            }
        }

        /// <summary>
        /// Serialized form of CData. The getter wraps the text in a CDATA section so markup
        /// characters are written without escaping, and for null or empty text it returns null so
        /// no Data element is emitted. On reading, the serializer passes the parsed section to the
        /// setter, and its Value becomes the stored text.
        /// </summary>
        public System.Xml.XmlCDataSection Data
        {
            get
            {
                return (System.String.IsNullOrEmpty(this._data))
                             ? null
                             : new System.Xml.XmlDocument().CreateCDataSection(this._data);
            }
            set
            {
                this._data = value.Value;
            }
        }

        /// <summary>
        /// Inline form: the content travels as CDATA and FilePath stays null, so no FilePath
        /// element is written. Target is not set here and must be assigned afterwards if it is
        /// needed.
        /// </summary>
        public static LiveLinkPOSCommandData Create(string type, DateTime applyDate, string data, string options)
        {
            var current = new LiveLinkPOSCommandData();
            current.Type      = type;
            current.ApplyDate = applyDate.ToString(LiveLinkPOSCommand.DateTimeFormat);
            current.CData     = data;
            current.Options   = options;
            return current;
        }
        /// <summary>
        /// File form: only the path is sent. CData and Options stay null, so neither a Data nor an
        /// Options element appears.
        /// </summary>
        public static LiveLinkPOSCommandData Create(string type, DateTime applyDate, string filePath)
        {
            LiveLinkPOSCommandData current = new LiveLinkPOSCommandData();
            current.Type      = type;
            current.ApplyDate = applyDate.ToString(LiveLinkPOSCommand.DateTimeFormat);
            current.FilePath  = filePath;
            return current;
        }
        public static LiveLinkPOSCommandData Parse(string xml)
        {
            return POSControl.DeserializeData<LiveLinkPOSCommandData>(xml);
        }
        public override string ToString()
        {
            return POSControl.FormatXML<LiveLinkPOSCommandData>(this, true, false);
        }
        [XmlIgnore]
        public string Target
        {
            get
            {
                return this.__Target;
            }
            set
            {
                this.__Target = value;
            }
        }

        [XmlIgnore]
        public string Type
        {
            get
            {
                return this.__Type;
            }
            set
            {
                this.__Type = value;
            }
        }

        [XmlIgnore]
        public string ApplyDate
        {
            get
            {
                return this.__ApplyDate;
            }
            set
            {
                this.__ApplyDate = value;
            }
        }

        [XmlIgnore]
        public string Options
        {
            get
            {
                return this.__Options;
            }
            set
            {
                this.__Options = value;
            }
        }
		
        [XmlIgnore]
        public string FilePath
        {
            get
            {
                return this.__FilePath;
            }
            set
            {
                this.__FilePath = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Target", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Target;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Type", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Type;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="ApplyDate", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __ApplyDate;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Options", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Options;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="FilePath", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __FilePath;
    }
}
