/*
 * Models an XML error report: Errors holds a flat run of Message elements followed by Error
 * elements, and each Error carries a return code and a message. XmlSerializer writes the public
 * double-underscore fields, while the XmlIgnore properties are what code uses. The collection
 * properties create an empty list on first read, so callers can add to them without a null check.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.BusinessObjects.DORLEZA
{
    [XmlRoot(ElementName = "Errors", IsNullable = false)]
    [Serializable]
    public class Errors
    {
        [XmlElement(Type = typeof(string), ElementName = "Message", IsNullable = false, DataType = "string")]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public MessageCollection __MessageCollection;
        [XmlIgnore]
        public MessageCollection MessageCollection { get { if (__MessageCollection == null) { __MessageCollection = new MessageCollection(); } return __MessageCollection; } set { __MessageCollection = value; } }

        [XmlElement(Type = typeof(Error), ElementName = "Error", IsNullable = false)]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public ErrorCollection __ErrorCollection;
        [XmlIgnore]
        public ErrorCollection ErrorCollection { get { if (__ErrorCollection == null) { __ErrorCollection = new ErrorCollection(); } return __ErrorCollection; } set { __ErrorCollection = value; } }
    }

    [XmlRoot(ElementName = "Error", IsNullable = false)]
    [Serializable]
    public class Error
    {
        [XmlElement(ElementName = "ReturnCode", IsNullable = false, DataType = "int")]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public int __ReturnCode;
        /// <summary>
        /// Setting ReturnCode also sets the Specified flag, which XmlSerializer checks before
        /// writing the element. Assigning __ReturnCode directly leaves the flag false, and the code
        /// is then left out of the XML, even when it is 0.
        /// </summary>
        [XmlIgnore]
        public int ReturnCode { get { return __ReturnCode; } set { __ReturnCode = value; __ReturnCodeSpecified = true; } }
        [XmlIgnore]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public bool __ReturnCodeSpecified;

        [XmlElement(ElementName = "Message", IsNullable = false, DataType = "string")]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public string __Message;
        [XmlIgnore]
        public string Message { get { return __Message; } set { __Message = value; } }
    }
}
