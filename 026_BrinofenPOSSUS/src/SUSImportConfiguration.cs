/*
 * Binds the SUS import type to its LiveLinkConfiguration settings by copying the enabled, gateway
 * and poll-interval values into base fields; Import holds the SUSPOS worker.
 */
using Brinofen.POS.Common;
using Brinofen.LiveLink.Interface;

namespace Brinofen.POS.SUS
{
    public class SUSImportConfiguration : ImportConfigurationBase
    {
        public SUSPOS Import { get; set; }

        public SUSImportConfiguration()
        {
            _importType = LiveLinkImportType.SUS;
            _enabled = LiveLinkConfiguration.SUSImportEnabled;
            _gatewayEnabled = LiveLinkConfiguration.SUSImportGatewayEnabled;
            _pollInterval = LiveLinkConfiguration.SUSImportPollInterval;
        }
    }
}
