using Brinofen.LiveLink.Interface;
using Brinofen.LiveLink;
using Brinofen.POS.Common;

namespace Brinofen.POS.IXVIRO
{
    /// <summary>
    /// Copies the IXVIRO settings into the import base once, when it is constructed. Changes made to
    /// the settings later do not reach an instance that already exists.
    /// </summary>
    public class IXVIROImportConfiguration : ImportConfigurationBase
    {
        public IXVIRO Import { get; set; }

        public IXVIROImportConfiguration() : base() {
            this._importType = Brinofen.LiveLink.Interface.LiveLinkImportType.IXVIRO;
            this._enabled = LiveLinkConfiguration.IXVIROEnabled;
            this._gatewayEnabled = IXVIROConfiguration.IXVIROGatewayEnabled;
            this._pollInterval = IXVIROConfiguration.IXVIROPollInterval;
        }
    }
}
