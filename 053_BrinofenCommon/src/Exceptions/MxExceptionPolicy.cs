namespace Brinofen.Common.Exceptions
{
    /// <summary>
    /// This class defines constants for specific exception policy definitions.
    /// </summary>
    public class MxExceptionPolicy
    {
        /// <summary>
        /// These strings must match policy names in the Exception Handling configuration, because
        /// they are passed to ExceptionPolicy.HandleException.
        /// </summary>
        public const string Data = "Data Policy";
        public const string Service = "Service Policy";
        public const string UI = "UI Policy";
        public const string MxQrouter = "MxQrouter Policy";
    }
}
