/*
 * Defines MxException and four serializable exceptions derived directly from it, so catching
 * MxException handles every one. Each has the standard constructor set: a parameterless one that
 * supplies a fixed default message, message and inner-exception overloads, and a protected
 * constructor used by deserialization.
 */
using System;
using System.Runtime.Serialization;

namespace Brinofen.Common.Exceptions
{
    #region Brinofen Exceptions

    [Serializable]
    public class MxException : Exception
    {
        /// <summary>
        /// Chains to the message constructor, so a bare throw still carries a non-empty default
        /// message.
        /// </summary>
        public MxException() : this("Brinofen Exception Raised") { }

        public MxException(string message) : base(message) { }

        public MxException(string message, Exception inner)
            : base(message, inner) { }

        /// <summary>
        /// Called by the serialization infrastructure; the subclasses chain their own to it so the
        /// base Exception fields are restored.
        /// </summary>
        protected MxException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>
    /// A sibling of MxUniqueIndexException, not its base, so catching one does not catch the other.
    /// </summary>
    [Serializable]
    public class MxConstraintException : MxException
    {
        public MxConstraintException() : this("Brinofen Constraint Exception Raised") { }

        public MxConstraintException(string message) : base(message) { }

        public MxConstraintException(string message, Exception inner)
            : base(message, inner) { }

        protected MxConstraintException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class MxUniqueIndexException : MxException
    {
        public MxUniqueIndexException() : this("Brinofen UniqueIndex Exception Raised") { }

        public MxUniqueIndexException(string message) : base(message) { }

        public MxUniqueIndexException(string message, Exception inner)
            : base(message, inner) { }

        protected MxUniqueIndexException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class MxMissingTradingDayExceptionException : MxException
    {
        public MxMissingTradingDayExceptionException() : this("Brinofen MxMissingTradingDayException Exception Raised") { }

        public MxMissingTradingDayExceptionException(string message) : base(message) { }

        public MxMissingTradingDayExceptionException(string message, Exception inner)
            : base(message, inner) { }

        protected MxMissingTradingDayExceptionException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class MxMailException : MxException
    {
        public MxMailException() : this("Could not send mail") { }

        public MxMailException(string message) : base(message) { }

        public MxMailException(string message, Exception inner)
            : base(message, inner) { }

        protected MxMailException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    #endregion
}
