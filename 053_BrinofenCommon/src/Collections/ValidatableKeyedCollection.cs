/*
 * Keyed collection that can report whether it is valid, with a list where validation results are
 * gathered.
 */
using System.Collections.Generic;
using Brinofen.Common.Domain;

namespace Brinofen.Common.Collections
{
    public abstract class ValidatableKeyedCollection<TKey, TItem> : KeyedCollection<TKey, TItem>, IValidatable
    {
        public bool IsValid()
        {
            // Passes the whole collection to ValidationHelper.ValidateAll and returns its answer.
            return ValidationHelper.ValidateAll(this);
        }

        private List<ValidationResult> _validationResults;
        public List<ValidationResult> ValidationResults
        {
            get
            {
                // The list is created on first read, so the getter never returns null and always
                // hands back the same list.
                if(_validationResults == null)
                {
                    _validationResults = new List<ValidationResult>();
                }
                return _validationResults;
            }
        }
    }
}
