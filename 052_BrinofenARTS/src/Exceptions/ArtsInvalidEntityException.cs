namespace Brinofen.ARTS.Exceptions {
    using System;

    /// <summary>
    /// Exception for when an entity is not valid or recognized
    /// </summary>
    public class ArtsInvalidEntityException : SystemException {
        /// <summary>
        /// Gets or sets the entity ID related to the error
        /// </summary>
        public int? EntityID { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="Brinofen.ARTS.Exceptions.ArtsInvalidEntityException"/> class.
        /// </summary>
        /// <param name="message">Message.</param>
        /// <param name="entityID">Entity ID.</param>
        public ArtsInvalidEntityException(string message, int? entityID) : base(message) {
            // EntityID is nullable, so null means the failing entity is unknown rather than entity
            // zero. Callers reading it should check HasValue before use, since no default is
            // substituted here.
            this.EntityID = entityID;
        }
    }
}
