using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.Obrerix
{
    /// <summary>
    /// Registers the Obrerix import with LiveLink, taking its values from the settings when
    /// constructed.
    /// </summary>
    public class ObrerixImportConfiguration : ImportConfigurationBase
    {
        public ObrerixPos Import { get; set; }

        public ObrerixImportConfiguration()
        {
            _importType = LiveLinkImportType.Obrerix;
            _enabled = LiveLinkConfiguration.ObrerixEnabled;
            _gatewayEnabled = ObrerixConfiguration.ObrerixGatewayEnabled;
            _pollInterval = ObrerixConfiguration.ObrerixPollInterval;
        }
    }
}
