/*
 * List<T> with the same self-validation members as the keyed collection: IsValid runs
 * ValidationHelper.ValidateAll on the list, and a lazily created ValidationResults list holds the
 * outcomes.
 */
using System.Collections.Generic;

using Brinofen.Common.Domain;

namespace Brinofen.Common.Collections
{
    public class ValidatableList<T> : List<T>, IValidatable
    {
        private List<ValidationResult> _validationResults;

        public ValidatableList() { }

        public ValidatableList(IEnumerable<T> collection) : base(collection){}

        /// <summary>
        /// Earlier results are not cleared, so an Error recorded by a previous call keeps this
        /// false.
        /// </summary>
        public bool IsValid()
        {
            return ValidationHelper.ValidateAll(this);
        }

        public List<ValidationResult> ValidationResults
        {
            get
            {
                if (_validationResults == null)
                    _validationResults = new List<ValidationResult>();
                return _validationResults;
            }
        }
    }
}
