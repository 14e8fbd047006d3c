/*
 * Disposable impersonation scope that reports whether it succeeded.
 */
using System;

namespace Brinofen.Common.Security
{
    public interface IImpersonator : IDisposable
    {
        bool Successful { get; }
    }
}
