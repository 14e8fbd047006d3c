/*
 * Builds the Evralin import's settings by copying its enabled flag, gateway flag and poll interval
 * from LiveLinkConfiguration into the base fields.
 */
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.Evralin
{
    public class EvralinImportConfiguration : ImportConfigurationBase
    {
        /// <summary>
        /// These values are read once here, so a later change to LiveLinkConfiguration is not seen
        /// by an existing instance.
        /// </summary>
        public EvralinImportConfiguration()
        {
            _importType = LiveLinkImportType.Evralin;
            _enabled = LiveLinkConfiguration.EvralinEnabled;
            _gatewayEnabled = LiveLinkConfiguration.EvralinGatewayEnabled;
            _pollInterval = LiveLinkConfiguration.EvralinPollInterval;
        }

        public EvralinPOS Import { get; set; }
    }
}
