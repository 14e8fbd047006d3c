/*
 * Contract for a validator that checks one validatable subject and returns pass or fail.
 */
namespace Brinofen.Common.Domain
{
    public interface IValidator<T> where T : IValidatable
    {
        bool Validate(T subject);
    }
}
