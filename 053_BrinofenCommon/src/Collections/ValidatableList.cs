/*
 * List<T> that can be checked for validity and carries a list of validation results, with the same
 * contract as the keyed version.
 */
using System.Collections.Generic;
using Brinofen.Common.Domain;

namespace Brinofen.Common.Collections
{
	/// <summary>
	/// Because the results field is not excluded, it is serialized along with the items.
	/// </summary>
	[System.Serializable]
    public class ValidatableList<T> : List<T>, IValidatable
    {
        List<ValidationResult> _validationResults;

		public ValidatableList() {}
		public ValidatableList(IEnumerable<T> collection) : base(collection) {}

        public bool IsValid()
        {
            return ValidationHelper.ValidateAll(this);
        }

        public List<ValidationResult> ValidationResults
        {
            get
            {
                // The list is created lazily, so callers can add to it without a null check, and
                // results persist between reads.
                if (_validationResults == null) _validationResults = new List<ValidationResult>();
                return _validationResults;
            }
        }
    }
}
