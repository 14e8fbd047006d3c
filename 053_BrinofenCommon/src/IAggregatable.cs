/*
 * Contract for a type that adds another instance of T into itself.
 */
namespace Brinofen.Common
{
    public interface IAggregatable<T>
    {
        void Sum(T a);
    }
}
