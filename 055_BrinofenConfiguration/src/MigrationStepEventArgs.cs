/*
 * Event data holding a single message string, set only by the constructor.
 */
using System;

namespace Brinofen.Configuration
{
    public class MigrationStepEventArgs : EventArgs
    {
        public MigrationStepEventArgs(string message)
        {
            Message = message;
        }

        public string Message { get; private set; }
    }
}
