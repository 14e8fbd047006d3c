/*
 * Holds three values for a folder: whether to process it, a Type stored as Processor, and how many
 * missing-object retries to allow.
 */
using System;
namespace Brinofen.MSBuild.SqlServerTarget
{
    internal class FolderProcessOption
    {
        internal FolderProcessOption(bool process, Type processor, int missingObjectRetries)
        {
            this.Process = process;
            this.Processor = processor;
            this.MissingObjectRetries = missingObjectRetries;
        }
        public Type Processor { get; set; }
        public bool Process { get; set; }
        public int MissingObjectRetries { get; set; }
    }
}
