/*
 * Disposable unit of work over an NHibernate ISession, with commit, rollback and a
 * read-uncommitted switch.
 */
using System;
using System.Data.Common;
using NHibernate;

namespace Brinofen.Common.Data
{
    public interface IUnitOfWork : IDisposable
    {
        void SetReadUncommitted();
        ISession Session { get; }
        void RollBack();
        void Commit();
    }
}
