/*
 * Builds the settings for the NewPOSTLD import type, copying the enabled flag, gateway flag and
 * poll interval from static configuration into base-class fields at construction.
 */
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.NewPOSTLD
{
    public class NewPOSTLDImportConfiguration : ImportConfigurationBase
    {
        public NewPOSTLDImportConfiguration()
        {
            _importType  = LiveLinkImportType.NewPOSTLD;
            _enabled = LiveLinkConfiguration.NewPOSTLDEnabled;
            _gatewayEnabled = NewPOSTLDConfiguration.NewPOSTLDGatewayEnabled;
            _pollInterval = NewPOSTLDConfiguration.NewPOSTLDPollInterval;
        }

        /// <summary>
        /// The constructor leaves this unset, so callers must assign it.
        /// </summary>
        public NewPOSTLD Import { get; set; }
    }
}
