/*
 * Defines the XML model for POS control messages and the shared helpers that print and parse it. A
 * POSControl root holds a date, a time, a Command and an MxData block. The Command carries
 * execution settings and a Parameters block, whose Errors part ParseErrorDetails reduces to one
 * message and one code. Value-type settings are paired with Specified flags that the property
 * setters raise, so only values that were assigned reach the XML. The generic static helpers on
 * POSControl are also what the LiveLink message classes call in Parse and ToString.
 */
using System;
using System.Xml.Serialization;

namespace Brinofen.BusinessObjects.DORLEZA
{
    /// <summary>
    /// Command element. ImportData is written as CDATA, and each enum and int member is emitted
    /// only when its paired Specified flag is true.
    /// </summary>
    [System.Xml.Serialization.XmlRootAttribute(ElementName="Command", IsNullable=false)]
    [Serializable]
    public class Command
    {
        [XmlIgnore]
        private string _importData;

        [XmlIgnore]
        public string ImportCData
        {
            get
            {
                return this._importData;
            }
            set
            {
                this._importData = value;
            }
        }

        /// <summary>
        /// Same CDATA round trip as the payload Data property: empty ImportCData yields null and no
        /// ImportData element, and on reading, the parsed section's Value is copied back.
        /// </summary>
        public System.Xml.XmlCDataSection ImportData
        {
            get
            {
                return (System.String.IsNullOrEmpty(this._importData))
                             ? null
                             : new System.Xml.XmlDocument().CreateCDataSection(this._importData);
            }
            set
            {
                this._importData = value.Value;
            }
        }
        /// <summary>
        /// Setting through this property marks the value as present; assigning __Type directly does
        /// not, and then no Type element is written. After deserialization this returns the enum
        /// default when the element was absent, so check __TypeSpecified to tell the two cases
        /// apart.
        /// </summary>
        [XmlIgnore]
        public CommandType Type
        {
            get
            {
                return this.__Type;
            }
            set
            {
                this.__Type = value;
                this.__TypeSpecified = true;
            }
        }

        [XmlIgnore]
        public string MxProducerType
        {
            get
            {
                return this.__MxProducerType;
            }
            set
            {
                this.__MxProducerType = value;
            }
        }

        /// <summary>
        /// Example: assigning 0 here still writes &lt;MxExpiration&gt;0&lt;/MxExpiration&gt;
        /// because the flag is raised, while a Command whose MxExpiration was never set writes no
        /// such element. MxRetry, MxRetryTotal, MxStatus, MxExecutionOrder and MxResultAction below
        /// follow the same rule.
        /// </summary>
        [XmlIgnore]
        public int MxExpiration
        {
            get
            {
                return this.__MxExpiration;
            }
            set
            {
                this.__MxExpiration = value;
                this.__MxExpirationSpecified = true;
            }
        }

        [XmlIgnore]
        public int MxRetry
        {
            get
            {
                return this.__MxRetry;
            }
            set
            {
                this.__MxRetry = value;
                this.__MxRetrySpecified = true;
            }
        }

        [XmlIgnore]
        public int MxRetryTotal
        {
            get
            {
                return this.__MxRetryTotal;
            }
            set
            {
                this.__MxRetryTotal = value;
                this.__MxRetryTotalSpecified = true;
            }
        }

        [XmlIgnore]
        public int MxStatus
        {
            get
            {
                return this.__MxStatus;
            }
            set
            {
                this.__MxStatus = value;
                this.__MxStatusSpecified = true;
            }
        }

        [XmlIgnore]
        public int MxExecutionOrder
        {
            get
            {
                return this.__MxExecutionOrder;
            }
            set
            {
                this.__MxExecutionOrder = value;
                this.__MxExecutionOrderSpecified = true;
            }
        }

        [XmlIgnore]
        public MxResultActionType MxResultAction
        {
            get
            {
                return this.__MxResultAction;
            }
            set
            {
                this.__MxResultAction = value;
                this.__MxResultActionSpecified = true;
            }
        }

        /// <summary>
        /// Lazily creates an empty Parameters block on first read. From then on a Parameters
        /// element is written, even if nothing was put into it.
        /// </summary>
        [XmlIgnore]
        public Parameters Parameters
        {
            get
            {
                if ((this.__Parameters == null))
                {
                    this.__Parameters = new Parameters();
                }
                return this.__Parameters;
            }
            set
            {
                this.__Parameters = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Type", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public CommandType __Type;
        /// <summary>
        /// The serializer pairs a bool named as a member plus "Specified" with that member. It
        /// writes the element only while the flag is true and sets the flag to true when it reads
        /// the element. Every Specified field below works the same way.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __TypeSpecified;
        [System.Xml.Serialization.XmlElementAttribute(ElementName="MxProducerType", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __MxProducerType;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="MxExpiration", IsNullable=false, DataType="int")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public int __MxExpiration;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __MxExpirationSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="MxRetry", IsNullable=false, DataType="int")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public int __MxRetry;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __MxRetrySpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="MxRetryTotal", IsNullable=false, DataType="int")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public int __MxRetryTotal;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __MxRetryTotalSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="MxStatus", IsNullable=false, DataType="int")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public int __MxStatus;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __MxStatusSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="MxExecutionOrder", IsNullable=false, DataType="int")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public int __MxExecutionOrder;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __MxExecutionOrderSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="MxResultAction", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public MxResultActionType __MxResultAction;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __MxResultActionSpecified;
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(Parameters), ElementName="Parameters", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public Parameters __Parameters;
    }

    /// <summary>
    /// A Name element plus a CDATA Data element, with the same rule as the other CDATA properties:
    /// empty text means the element is absent. Field below has the identical shape.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="Cell")]
    [System.Xml.Serialization.XmlRootAttribute]
    [Serializable]
    public class Cell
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
        /// Each read builds a new CDATA node from a throwaway XmlDocument, so changes made to a
        /// returned node are not kept; assign CData instead.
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
        [XmlIgnore]
        public string Name
        {
            get
            {
                return this.__Name;
            }
            set
            {
                this.__Name = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Name", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Name;
    }

    /// <summary>
    /// Same shape and rules as Cell, under the type name Field.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="Field")]
    [System.Xml.Serialization.XmlRootAttribute]
    [Serializable]
    public class Field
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
        [XmlIgnore]
        public string Name
        {
            get
            {
                return this.__Name;
            }
            set
            {
                this.__Name = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Name", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Name;
    }

    /// <summary>
    /// Argument and reply block of a Command: strings such as the business date, status, job and
    /// punch time, flags and an amount, plus nested Operator, Screens and Errors elements.
    /// </summary>
    [System.Xml.Serialization.XmlRootAttribute(ElementName="Parameters", IsNullable=false)]
    [Serializable]
    public class Parameters
    {
        /// <summary>
        /// Reduces Errors to one message and code in priority order. The first entry of
        /// ErrorCollection gives both; otherwise the first MessageCollection entry, if it is
        /// non-empty, gives the message with code 0; otherwise the message is empty and the code 0.
        /// Only index 0 is examined, so later errors are not reported. Reading Errors creates the
        /// block if it was absent, so a later serialization includes an Errors element.
        /// </summary>
        public void ParseErrorDetails(out string message, out int code)
        {
            // Logs the error count before choosing, so the log shows how many entries existed even
            // though only the first is returned.
            RENVATEC.Utilities.MxLogger.LogInformation(RENVATEC.Utilities.MxLogger.LogCategory.Peripheral,
                                                  "ParseErrorDetails: count={0}", this.Errors.ErrorCollection.Count);
            if (this.Errors.ErrorCollection.Count > 0)
            {
                message = this.Errors.ErrorCollection[0].Message;
                code    = this.Errors.ErrorCollection[0].ReturnCode;
            }
            else
            {
                // The null-or-empty check keeps a null first message away from ToString and makes
                // an empty one give the same result as no messages.
                if (this.Errors.MessageCollection.Count > 0 &&
                    !string.IsNullOrEmpty(this.Errors.MessageCollection[0]))
                {
                    message = this.Errors.MessageCollection[0].ToString();
                    code    = 0;
                }
                else
                {
                    message = string.Empty;
                    code    = 0;
                }
            }
        }

        [XmlIgnore]
        public string BusinessDate
        {
            get
            {
                return this.__BusinessDate;
            }
            set
            {
                this.__BusinessDate = value;
            }
        }

        [XmlIgnore]
        public string Status
        {
            get
            {
                return this.__Status;
            }
            set
            {
                this.__Status = value;
            }
        }

        /// <summary>
        /// Bool flags use the Specified pairing too, so an explicit false and a never-assigned flag
        /// produce different XML: the first writes false and the second writes nothing.
        /// </summary>
        [XmlIgnore]
        public bool AllCashiers
        {
            get
            {
                return this.__AllCashiers;
            }
            set
            {
                this.__AllCashiers = value;
                this.__AllCashiersSpecified = true;
            }
        }

        [XmlIgnore]
        public bool ReturnSuccessIfClosed
        {
            get
            {
                return this.__ReturnSuccessIfClosed;
            }
            set
            {
                this.__ReturnSuccessIfClosed = value;
                this.__ReturnSuccessIfClosedSpecified = true;
            }
        }

        [XmlIgnore]
        public bool ReturnSuccessIfOpen
        {
            get
            {
                return this.__ReturnSuccessIfOpen;
            }
            set
            {
                this.__ReturnSuccessIfOpen = value;
                this.__ReturnSuccessIfOpenSpecified = true;
            }
        }

        [XmlIgnore]
        public string JobID
        {
            get
            {
                return this.__JobID;
            }
            set
            {
                this.__JobID = value;
            }
        }

        [XmlIgnore]
        public string PunchTime
        {
            get
            {
                return this.__PunchTime;
            }
            set
            {
                this.__PunchTime = value;
            }
        }

        /// <summary>
        /// The serializer writes the decimal in culture-independent form, so 12.5 appears as 12.5,
        /// with a point as the separator.
        /// </summary>
        [XmlIgnore]
        public decimal Amount
        {
            get
            {
                return this.__Amount;
            }
            set
            {
                this.__Amount = value;
                this.__AmountSpecified = true;
            }
        }

        /// <summary>
        /// Like Screens and Errors below, this is created empty on first read, and from then on its
        /// element is written.
        /// </summary>
        [XmlIgnore]
        public Operator Operator
        {
            get
            {
                if ((this.__Operator == null))
                {
                    this.__Operator = new Operator();
                }
                return this.__Operator;
            }
            set
            {
                this.__Operator = value;
            }
        }

        [XmlIgnore]
        public Screens Screens
        {
            get
            {
                if ((this.__Screens == null))
                {
                    this.__Screens = new Screens();
                }
                return this.__Screens;
            }
            set
            {
                this.__Screens = value;
            }
        }

        [XmlIgnore]
        public Errors Errors
        {
            get
            {
                if ((this.__Errors == null))
                {
                    this.__Errors = new Errors();
                }
                return this.__Errors;
            }
            set
            {
                this.__Errors = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(ElementName="BusinessDate", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __BusinessDate;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Status", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Status;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="AllCashiers", IsNullable=false, DataType="boolean")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __AllCashiers;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __AllCashiersSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="ReturnSuccessIfClosed", IsNullable=false, DataType="boolean")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __ReturnSuccessIfClosed;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __ReturnSuccessIfClosedSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="ReturnSuccessIfOpen", IsNullable=false, DataType="boolean")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __ReturnSuccessIfOpen;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __ReturnSuccessIfOpenSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="JobID", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __JobID;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="PunchTime", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __PunchTime;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Amount", IsNullable=false, DataType="decimal")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public decimal __Amount;
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public bool __AmountSpecified;
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(Operator), ElementName="Operator", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public Operator __Operator;
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(Screens), ElementName="Screens", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public Screens __Screens;
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(Errors), ElementName="Errors", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public Errors __Errors;
    }

    /// <summary>
    /// Root envelope, plus the static formatting, parsing and printing helpers that the message
    /// classes in this namespace use.
    /// </summary>
    [System.Xml.Serialization.XmlRootAttribute(ElementName="POSControl", IsNullable=false)]
    [Serializable]
    public class POSControl
    {
        [XmlIgnore]
        public string Date
        {
            get
            {
                return this.__Date;
            }
            set
            {
                this.__Date = value;
            }
        }

        [XmlIgnore]
        public string Time
        {
            get
            {
                return this.__Time;
            }
            set
            {
                this.__Time = value;
            }
        }

        [XmlIgnore]
        public Command Command
        {
            get
            {
                if ((this.__Command == null))
                {
                    this.__Command = new Command();
                }
                return this.__Command;
            }
            set
            {
                this.__Command = value;
            }
        }

        [XmlIgnore]
        public MxData MxData
        {
            get
            {
                if ((this.__MxData == null))
                {
                    this.__MxData = new MxData();
                }
                return this.__MxData;
            }
            set
            {
                this.__MxData = value;
            }
        }

        /// <summary>
        /// Stores both arguments as given. A null argument leaves that field null, so its element
        /// is omitted, but a later read of the Command or MxData property creates an empty one.
        /// </summary>
        public static POSControl CreateMessage(Command currentCommand, MxData mxData)
        {
            POSControl current = new POSControl();
            current.Command    = currentCommand;
            current.MxData     = mxData;
            return current;
        }

        /// <summary>
        /// Month, day and four-digit year, zero-padded, so month 3, day 5 gives 03/05 followed by
        /// the year. No format provider is passed, so the '/' is the current culture's date
        /// separator.
        /// </summary>
        public static string FormatDate(DateTime dateValue)
        {
            return dateValue.ToString("MM/dd/yyyy");
        }
        /// <summary>
        /// 24-hour time with seconds; the ':' comes from the current culture's time separator.
        /// </summary>
        public static string FormatTime(DateTime dateValue)
        {
            return dateValue.ToString("HH:mm:ss");
        }
        /// <summary>
        /// The two patterns above joined by a space. This differs from
        /// LiveLinkPOSCommand.DateTimeFormat, which puts the year first and uses dashes.
        /// </summary>
        public static string FormatDateTime(DateTime value)
        {
            return value.ToString("MM/dd/yyyy HH:mm:ss");
        }
        /// <summary>
        /// Reads a T from an XML string and builds a new serializer on each call. Setting
        /// XmlResolver to null stops the reader from resolving external resources that the text
        /// references. Throws ArgumentNullException for a null xml, and InvalidOperationException
        /// when the XML is malformed or its root does not match T.
        /// </summary>
        public static T DeserializeData<T>(string xml)
        {
            using (var stringReader = new System.IO.StringReader(xml))
            {
                using (var reader = new System.Xml.XmlTextReader(stringReader))
                {
                    reader.XmlResolver = null;
                    var serializer = new XmlSerializer(typeof(T));
                    return (T)serializer.Deserialize(reader);
                }
            }
        }
        /// <summary>
        /// Same as DeserializeData but reads a file opened read-only; FileMode.Open throws
        /// FileNotFoundException when the file does not exist. The using blocks close the reader
        /// and the file before the result reaches the caller.
        /// </summary>
        public static T DeserializeDocument<T>(string fileName)
        {
            using (var fileStream = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read))
            {
                using (var reader = new System.Xml.XmlTextReader(fileStream))
                {
                    reader.XmlResolver = null;
                    var serializer = new XmlSerializer(typeof(T));
                    return (T)serializer.Deserialize(reader);
                }
            }
        }

        /// <summary>
        /// Convenience overload that always indents.
        /// </summary>
        public static string FormatXML<T>(T serializableData, bool omitXmlDeclaration)
        {
            return FormatXML(serializableData, omitXmlDeclaration, true);
        }

        /// <summary>
        /// Serializes with an empty default namespace and an empty prefix map, so the output
        /// carries no xmlns, xsi or xsd declarations. New-line handling is Entitize, so a
        /// normalising reader reads new-line characters back unchanged.
        /// </summary>
        public static string FormatXML<T>(T serializableData, bool omitXmlDeclaration, bool indentXml)
        {
            var xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(T), string.Empty);
            var memStrm = new System.IO.MemoryStream();

            var nmspcs = new System.Xml.Serialization.XmlSerializerNamespaces();
            nmspcs.Add("", "");

            System.Xml.XmlWriterSettings xmlSettings = new System.Xml.XmlWriterSettings();
            xmlSettings.OmitXmlDeclaration = omitXmlDeclaration;
            xmlSettings.Encoding = System.Text.Encoding.UTF8;
            xmlSettings.Indent = indentXml;
            xmlSettings.NewLineHandling = System.Xml.NewLineHandling.Entitize;

            // The writer has to be closed before the buffer is read, because closing flushes its
            // pending output into the stream.
            System.Xml.XmlWriter xmlTextWriter = System.Xml.XmlWriter.Create(memStrm, xmlSettings);

            xmlSerializer.Serialize(xmlTextWriter, serializableData, nmspcs);

            xmlTextWriter.Close();

            memStrm.Close();
            var strmData = string.Empty;
            // GetBuffer returns the whole internal array, which is usually longer than the data
            // written and padded with zero bytes. The UTF-8 encoding also writes a byte-order mark
            // first. Both end up in the decoded string and are trimmed in the next two steps.
            strmData = System.Text.Encoding.UTF8.GetString(memStrm.GetBuffer());
            // Drops everything before the first '<', which is character 60, removing the
            // byte-order mark. When omitXmlDeclaration is false, the '<?xml' header starts at that
            // point and is kept.
            strmData = strmData.Substring(strmData.IndexOf(System.Convert.ToChar(60)));
            // Drops everything after the last '>', which is character 62, removing the trailing
            // zero characters. Example: a buffer holding the mark, then <a>x</a>, then unused
            // zeros becomes exactly <a>x</a>.
            strmData = strmData.Substring(0, (strmData.LastIndexOf(System.Convert.ToChar(62)) + 1));

            return strmData;
        }

        /// <summary>
        /// Date and Time are plain strings. FormatDate and FormatTime produce values in the usual
        /// shape, but nothing here enforces it.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Date", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Date;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Time", IsNullable=false, DataType="string")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public string __Time;
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(Command), ElementName="Command", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public Command __Command;
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(MxData), ElementName="MxData", IsNullable=false)]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public MxData __MxData;
    }
}
