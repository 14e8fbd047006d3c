/*
 * Contract for objects that can check themselves and expose a list of validation results.
 */
using System.Collections.Generic;

namespace Brinofen.Common.Domain
{
    public interface IValidatable
    {
        bool IsValid();
        List<ValidationResult> ValidationResults { get; }
    }
}
