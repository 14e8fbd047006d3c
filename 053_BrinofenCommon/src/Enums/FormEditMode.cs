/*
 * Form modes; None is 0, so it is the default value for an unset field.
 */
namespace Brinofen.Common.Enums
{
    public enum FormEditMode
    {
        None = 0,
        Edit = 1,
        Add = 2,
    }
}
