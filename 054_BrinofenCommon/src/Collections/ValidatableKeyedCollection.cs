/*
 * Keyed collection that can validate itself: IsValid hands the collection to
 * ValidationHelper.ValidateAll, and a lazily created ValidationResults list holds the outcomes.
 */
using System.Collections.Generic;
using Brinofen.Common.Domain;

namespace Brinofen.Common.Collections
{
    public abstract class ValidatableKeyedCollection<TKey, TItem> : KeyedCollection<TKey, TItem>, IValidatable
    {
        private List<ValidationResult> _validationResults;

        /// <summary>
        /// ValidationResults is not cleared here, so entries left by earlier calls are counted
        /// again.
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
