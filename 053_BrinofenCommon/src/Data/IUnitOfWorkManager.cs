namespace Brinofen.Common.Data
{
    /// <summary>
    /// CreateUnitOfWork sets how the commit happens.
    /// </summary>
    public interface IUnitOfWorkManager
    {
        IUnitOfWork CurrentUnitOfWork { get; }
        IUnitOfWork CreateUnitOfWork(UnitOfWorkCommit unitOfWorkCommit);
    }

    /// <summary>
    /// These numbers may be stored, so keep the existing values.
    /// </summary>
    public enum UnitOfWorkCommit
    {
        Automatic = 0,
        // call committing manually!
        Manual = 1,
        // commit happens inside the provider through stored procedure or such like.
        Never = 2
    }
}
