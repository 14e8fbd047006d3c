/*
 * Exception that carries the IValidatable object that failed validation, so a handler can read
 * that object's ValidationResults through InvalidObject.
 */
using System;
using System.Runtime.Serialization;

namespace Brinofen.Common.Domain
{
    [Serializable]
    public class ValidationException : Exception
    {
        private IValidatable _invalidObject;

        public ValidationException(IValidatable invalidObject)
            : base()
        {
            _invalidObject = invalidObject;
        }

        public ValidationException(IValidatable invalidObject, string message)
            : base(message)
        {
            _invalidObject = invalidObject;
        }

        public ValidationException(IValidatable invalidObject, string message, Exception inner)
            : base(message, inner)
        {
            _invalidObject = invalidObject;
        }

        public IValidatable InvalidObject
        {
            get
            {
                return _invalidObject;
            }
        }

        /// <summary>
        /// Restores only the base Exception state; _invalidObject is neither written nor read, so
        /// InvalidObject is null after deserialization.
        /// </summary>
        protected ValidationException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
