/*
 * Copies the enabled flag (read from LiveLinkConfiguration), the gateway flag and the poll
 * interval into the base import fields at construction. Later setting changes are therefore not
 * seen by this instance. Import holds the service.
 */
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.HomeService
{
    public class HomeServiceImportConfiguration : ImportConfigurationBase
    {
        public HomeServiceImportConfiguration()
        {
            _importType = LiveLinkImportType.HomeService;
            _enabled = LiveLinkConfiguration.HomeServiceEnabled;
            _gatewayEnabled = HomeServiceConfiguration.HomeServiceGatewayEnabled;
            _pollInterval = HomeServiceConfiguration.HomeServicePollInterval;
        }

        public HomeService Import { get; set; }
    }
}
