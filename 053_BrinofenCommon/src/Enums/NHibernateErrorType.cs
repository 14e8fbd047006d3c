/*
 * Error kinds; ObjectNotFoundException is 1, so 0 names no member.
 */
namespace Brinofen.Common.Enums
{
    public enum NhibernateErrorType
    {
        ObjectNotFoundException = 1,
    }
}
