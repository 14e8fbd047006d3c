using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// Holds the configuration values of the NAXML import; the core's poll loop runs the journal
    /// import (Import.Process) and the movement import (MovementImport.Process).
    /// </summary>
    public class NAXMLImportConfiguration : ImportConfigurationBase
    {
        /// <summary>
        /// Enabled flags and poll interval are read once at construction.
        /// </summary>
        public NAXMLImportConfiguration()
        {
            _importType = LiveLinkImportType.NAXML;
            _enabled = LiveLinkConfiguration.NAXMLEnabled;
            _gatewayEnabled = LiveLinkConfiguration.NAXMLGatewayEnabled;
            _pollInterval = LiveLinkConfiguration.NAXMLPollInterval;
        }

        public NAXMLPOS Import { get; set; }

        public NAXMLMovement MovementImport { get; set; }
    }
}
