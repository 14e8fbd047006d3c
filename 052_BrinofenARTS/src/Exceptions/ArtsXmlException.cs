namespace Brinofen.ARTS.Exceptions {
    using System;

    /// <summary>
    /// Exception for issues related to ARTS XML.
    /// </summary>
    public class ArtsXmlException : SystemException {
        /// <summary>
        /// Gets or sets the name of the XML file being processed.
        /// </summary>
        /// <value>The name of the file.</value>
        public string FileName { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="Brinofen.ARTS.Exceptions.ArtsXmlException"/> class.
        /// </summary>
        /// <param name="message">Message.</param>
        /// <param name="fileName">File name.</param>
        public ArtsXmlException(string message, string fileName) : base(message) {
            // This exception has no inner exception, so it is meant for structural problems found
            // by inspecting the document itself, such as a missing root element, with FileName
            // identifying the source.
            this.FileName = fileName;
        }
    }
}
