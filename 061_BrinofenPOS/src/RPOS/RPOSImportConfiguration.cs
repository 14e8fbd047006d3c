/*
 * Sets up the RPOS import type, taking its enabled, gateway-enabled and poll-interval settings
 * from LiveLinkConfiguration when constructed; Import holds a RadiantRPOS.
 */
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.RPOS
{
    public class RPOSImportConfiguration: ImportConfigurationBase
    {
        public RadiantRPOS Import { get; set; }

        public RPOSImportConfiguration()
        {
            _importType = LiveLinkImportType.RPOS;
            _enabled = LiveLinkConfiguration.RPOSEnabled;
            _gatewayEnabled = LiveLinkConfiguration.RPOSGatewayEnabled;
            _pollInterval = LiveLinkConfiguration.RPOSPollInterval;
        }
    }
}
