/*
 * Carries an operator's name, integer ID and SSN as XML elements. A string field that is null is
 * left out of the output. ID is written only after it is assigned through the ID property, which
 * sets __IDSpecified. A document read without an ID element leaves ID at 0 with the flag false.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.BusinessObjects.DORLEZA
{
    [XmlRoot(ElementName = "Operator", IsNullable = false)]
    [Serializable]
    public class Operator
    {
        [XmlElement(ElementName = "Name", IsNullable = false, DataType = "string")]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public string __Name;
        [XmlIgnore]
        public string Name { get { return __Name; } set { __Name = value; } }

        [XmlElement(ElementName = "ID", IsNullable = false, DataType = "int")]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public int __ID;
        [XmlIgnore]
        public int ID { get { return __ID; } set { __ID = value; __IDSpecified = true; } }
        [XmlIgnore]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public bool __IDSpecified;

        [XmlElement(ElementName = "SSN", IsNullable = false, DataType = "string")]
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public string __SSN;
        [XmlIgnore]
        public string SSN { get { return __SSN; } set { __SSN = value; } }
    }
}
