/*
 * Four string constants naming exception policies, each value being its field name followed by "
 * Policy".
 */
namespace Brinofen.Common.Logging
{
    public class MxExceptionPolicy
    {
        public const string Data = "Data Policy";
        public const string Service = "Service Policy";
        public const string UI = "UI Policy";
        public const string MxQrouter = "MxQrouter Policy";
    }
}
