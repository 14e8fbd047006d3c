using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.Breeze
{
    /// <summary>
    /// Joins the Breeze import to the poll loop: switched on by BreezeEnabled, run every
    /// BreezePollInterval minutes over the last BreezeDaysToRecoverOnStartUp days on the first
    /// poll and the last BreezeDaysToReprocess days after it.
    /// </summary>
    public class BreezeImportConfiguration : ImportConfigurationBase
    {
        public BreezeImportConfiguration()
        {
            _importType = LiveLinkImportType.Breeze;
            _enabled = LiveLinkConfiguration.BreezeEnabled;
            _gatewayEnabled = LiveLinkConfiguration.BreezeGatewayEnabled;
            _pollInterval = LiveLinkConfiguration.BreezePollInterval;
            DaysToRecoverOnStartUp = LiveLinkConfiguration.BreezeDaysToRecoverOnStartUp;
            DaysToReprocess = LiveLinkConfiguration.BreezeDaysToReprocess;
        }

        public int DaysToRecoverOnStartUp { get; set; }

        public int DaysToReprocess { get; set; }

        /// <summary>
        /// Gets and sets the import
        /// </summary>
        public BreezePOS Import { get; set; }
    }
}
