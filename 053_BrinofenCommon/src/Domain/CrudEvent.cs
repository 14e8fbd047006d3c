/*
 * Names the create, read, update and delete operations, numbered 0 to 3 by default.
 */
namespace Brinofen.Common.Domain
{
    public enum CrudEvent
    {
        Create,
        Read,
        Update,
        Delete,
    }
}
