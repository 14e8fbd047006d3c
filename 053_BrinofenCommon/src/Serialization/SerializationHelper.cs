using System;
using System.Data.SqlTypes;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace Brinofen.Common.Serialization
{
    /// <summary>
    /// XML serialisation of business objects and their lists. The output is plain XML; callers
    /// that send it compress it themselves.
    /// </summary>
    public class SerializationHelper
    {
        /// <summary>
        /// The object as an XML document; 001 Aloha makes an instance and calls this late bound.
        /// </summary>
        public XmlDocument SerializeToXmlDocument(object value)
        {
            var document = new XmlDocument();
            using (var stream = XmlSerialise(value, value.GetType(), new Type[0])) document.Load(stream);
            return document;
        }

        /// <summary>
        /// As SerializeToXmlDocument(object), with the type named by the caller (033 Compris).
        /// </summary>
        public XmlDocument SerializeToXmlDocument<T>(T value)
        {
            return SerializeToXmlDocument((object)value);
        }

        /// <summary>
        /// Writes the object as XML into a new stream, rewound to its start.
        /// </summary>
        public static MemoryStream XmlSerialise<T>(T value)
        {
            return XmlSerialise(value, new Type[0]);
        }

        /// <summary>
        /// As XmlSerialise, with the derived types the serialiser must know besides T.
        /// </summary>
        public static MemoryStream XmlSerialise<T>(T value, Type[] extraTypes)
        {
            return XmlSerialise(value, typeof(T), extraTypes);
        }

        static MemoryStream XmlSerialise(object value, Type type, Type[] extraTypes)
        {
            var stream = new MemoryStream();
            new XmlSerializer(type, extraTypes).Serialize(stream, value);
            stream.Position = 0;
            return stream;
        }

        public static SqlXml XmlSerialiseToSqlXml<T>(T value, Type[] extraTypes)
        {
            return new SqlXml(XmlSerialise(value, extraTypes));
        }

        public static T XmlDeserialise<T>(Stream stream, Type[] extraTypes)
        {
            return (T)new XmlSerializer(typeof(T), extraTypes).Deserialize(stream);
        }

        public static T XmlDeserialise<T>(XmlReader reader, Type[] extraTypes)
        {
            return (T)new XmlSerializer(typeof(T), extraTypes).Deserialize(reader);
        }
    }
}
