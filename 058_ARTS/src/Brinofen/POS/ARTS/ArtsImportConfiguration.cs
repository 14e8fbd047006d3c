using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.ARTS
{
    /// <summary>
    /// Holds all configuration values related to the ARTS import to LiveLink senario
    /// </summary>
    public class ArtsImportConfiguration : ImportConfigurationBase
    {
        #region Constructors

        /// <summary>
        /// Enabled flags and poll interval are read once at construction, so later changes to
        /// LiveLinkConfiguration do not reach an existing instance.
        /// </summary>
        public ArtsImportConfiguration()
        {
            _importType = LiveLinkImportType.Arts;
            _enabled = LiveLinkConfiguration.ArtsEnabled;
            _gatewayEnabled = LiveLinkConfiguration.ArtsGatewayEnabled;
            _pollInterval = LiveLinkConfiguration.ArtsPollInterval;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets and sets the import
        /// </summary>
        public ArtsPosImport Import { get; set; }
        #endregion
    }
}
