namespace Brinofen.Common.Logging
{
    /// <summary>
    /// Indicates the importance of a log message
    /// </summary>
    public enum LogPriority
    {
        /// <summary>
        /// Low priority, just an information message
        /// </summary>
        Low = 10,
        /// <summary>
        /// Medium priority, can indicate error or an important information
        /// </summary>
        Medium = 20,
        /// <summary>
        /// High priority, business logic warning or sert message
        /// </summary>
        High = 30
    }
}
