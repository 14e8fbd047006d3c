using System.IO;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Schema;

namespace Brinofen.Common.ExtensionMethods
{
    public static class XmlExtensions
    {
        /// <summary>
        /// Converts to an XML document.
        /// </summary>
        /// <param name="xDocument">The XDocument.</param>
        public static XmlDocument ToXmlDocument(this XDocument xDocument)
        {
            var xmlDocument = new XmlDocument();
            // The reader is disposed once loading finishes.
            using (XmlReader xmlReader = xDocument.CreateReader()) xmlDocument.Load(xmlReader);
            return xmlDocument;
        }

        /// <summary>
        /// Converts to an XML document.
        /// </summary>
        /// <param name="xmlDocument">The XML document.</param>
        public static XDocument ToXDocument(this XmlDocument xmlDocument)
        {
            using (var nodeReader = new XmlNodeReader(xmlDocument))
            {
                // Nodes before the root element, such as comments or processing instructions, are
                // skipped. They do not reach the XDocument.
                nodeReader.MoveToContent();
                return XDocument.Load(nodeReader);
            }
        }

        /// <summary>
        /// Validates an XML document against its XSD schema.
        /// </summary>
        /// <param name="xmlDocument">The XML document.</param>
        /// <param name="schema">The XSD schema.</param>
        /// <param name="message">The error message.</param>
        public static bool ValidateAgainstXsd(this XmlDocument xmlDocument, string schema, out string message)
        {
            var xmlSchemaSet = new XmlSchemaSet();
            // The string is read as a schema location, not as XSD text. Null takes the target
            // namespace from the schema itself. A bad schema throws here, outside the try below.
            xmlSchemaSet.Add(null, schema);

            var xmlReaderSettings = new XmlReaderSettings { ValidationType = ValidationType.Schema, Schemas = xmlSchemaSet };

            // The document is validated from its serialized text, and the document itself is left
            // unchanged.
            using (var xmlReader = XmlReader.Create(new StringReader(xmlDocument.OuterXml), xmlReaderSettings))
            {
                try
                {
                    // Reading to the end runs validation. With no ValidationEventHandler, the
                    // first violation throws, so only that one message is returned.
                    while (xmlReader.Read()) { }
                    message = string.Empty;
                    return true;
                }
                catch (XmlSchemaException ex)
                {
                    message = ex.Message;
                    return false;
                }
            }
        }

        /// <summary>
        /// Creates the attribute.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <param name="doc">The doc.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="attributeValue">The attribute value.</param>
        public static void CreateAttribute(this XmlNode node, XmlDocument doc, string attributeName, string attributeValue)
        {
            // A null or empty name adds nothing and raises no error.
            if (string.IsNullOrEmpty(attributeName)) return;
            // doc must own node, or Append throws. An existing attribute with the same name is
            // replaced.
            XmlAttribute attribute = doc.CreateAttribute(attributeName);
            attribute.Value = attributeValue;
            node.Attributes.Append(attribute);
        }
    }


}
