namespace Brinofen.MSBuild.Data
{
    /// <summary>
    /// How sql statements are to be executed
    /// </summary>
    internal enum ExecutionTypes
    {
        Default = 0,
        ParseOnly = 1,
        NoExec = 2,
        /// <summary>
        /// No case in SetExecutionOption handles this value, so it behaves like Default.
        /// </summary>
        RefreshMeta = 3
    }
}
