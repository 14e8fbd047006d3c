namespace Brinofen.ARTS.Exceptions {
    using System;

    /// <summary>
    /// Exception for when there is an issues when processing an ARTS file.
    /// </summary>
    public class ArtsFileProcessException : SystemException {
        /// <summary>
        /// Gets or sets the name of the file being processed.
        /// </summary>
        /// <value>The name of the file.</value>
        public string FileName { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="Brinofen.ARTS.Exceptions.ArtsFileProcessException"/> class.
        /// </summary>
        /// <param name="message">Message.</param>
        /// <param name="fileName">File name.</param>
        /// <param name="innerException">Inner exception.</param>
        public ArtsFileProcessException(string message, string fileName, Exception innerException) : base(message, innerException) {
            // The inner exception is passed to the base class so the original parse or I/O failure
            // and its stack trace stay reachable through InnerException, while FileName names the
            // file that was being loaded.
            this.FileName = fileName;
        }
    }
}
