/*
 * Hands out the two LiveLink repositories, for POS commands and session commands.
 */
namespace Brinofen.Data.LiveLink.Interfaces
{
    public interface ILiveLinkFactory
    {
        IPOSCommandRepository GetPOSCommandRepository();
        ISessionCommandRepository GetSessionCommandRepository();
    }
}
