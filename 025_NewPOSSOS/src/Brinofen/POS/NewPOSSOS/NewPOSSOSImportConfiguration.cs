/*
 * Registers the NewPOSSOS importer with the shared import framework. The constructor sets the
 * import type, takes the enabled flag from LiveLinkConfiguration, and takes the gateway and poll
 * settings from NewPOSSOSConfiguration.
 */
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.NewPOSSOS
{
    public class NewPOSSOSImportConfiguration : ImportConfigurationBase
    {
        public NewPOSSOS Import { get; set; }
        public NewPOSSOSImportConfiguration()
        {
            _importType = LiveLinkImportType.NewPOSSOS;
            _enabled = LiveLinkConfiguration.NewPOSSOSEnabled;
            _gatewayEnabled = NewPOSSOSConfiguration.NewPOSSOSGatewayEnabled;
            _pollInterval = NewPOSSOSConfiguration.NewPOSSOSPollInterval;
        }
    }
}
