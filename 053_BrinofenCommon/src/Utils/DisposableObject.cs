/*
 * Wraps a caller-supplied action as an IDisposable, so it can run at the end of a using block; the
 * action runs at most once, on the first Dispose call.
 */
using System;

namespace Brinofen.Common.Utils
{
    public class DisposableObject : IDisposable
    {
        private readonly Action dispose;
        /// <summary>
        /// Set after the first pass so that repeated Dispose calls skip the action.
        /// </summary>
        private bool disposedValue;

        public DisposableObject(Action dispose)
        {
            this.dispose = dispose;
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    // A null action is accepted; disposing then only marks the object as disposed.
                    if (dispose != null)
                    {
                        dispose();
                    }
                }

                disposedValue = true;
            }
        }
        
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
