/*
 * Named string constants identifying four exception-handling policies: Data, Service, UI and
 * MxQrouter.
 */
namespace Brinofen.Common.Exceptions
{
    public class MxExceptionPolicy
    {
        public const string Data = "Data Policy";
        public const string Service = "Service Policy";
        public const string UI = "UI Policy";
        public const string MxQrouter = "MxQrouter Policy";
    }
}
