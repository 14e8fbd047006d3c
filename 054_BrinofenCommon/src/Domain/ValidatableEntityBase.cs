/*
 * Entity base with self-validation: IsValid empties ValidationResults, then
 * ValidationHelper.ValidateAll runs the validation passes on this entity and reports false if any
 * Error result was recorded.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Brinofen.Common.Domain
{
    [Serializable]
    public abstract class ValidatableEntityBase : EntityBase, IValidatable
    {
        /// <summary>
        /// Not serialized, so a deserialized entity recreates an empty list on first access.
        /// </summary>
        [NonSerialized]
        private List<ValidationResult> _validationResult;

        public bool IsValid()
        {
            ValidationResults.Clear();

            return ValidationHelper.ValidateAll(this);
        }

        [XmlIgnore]
        public List<ValidationResult> ValidationResults
        {
            get
            {
                if (_validationResult == null)
                {
                    _validationResult = new List<ValidationResult>();
                }

                return _validationResult;
            }
            private set { _validationResult = value; }
        }
    }
}
