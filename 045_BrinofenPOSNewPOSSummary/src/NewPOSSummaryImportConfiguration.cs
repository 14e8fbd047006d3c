/*
 * Registers the summary gateway as a LiveLink import, copying its type, both enable flags and the
 * poll interval once, at construction.
 */
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.NewPOSSummary {
    public class NewPOSSummaryImportConfiguration : ImportConfigurationBase {

        public NewPOSSummary Import{ get; set; }

        public NewPOSSummaryImportConfiguration() {
            _importType = LiveLinkImportType.NewPOSSummary;
            _enabled = LiveLinkConfiguration.NewPOSSummaryEnabled;
            _gatewayEnabled = NewPOSSummaryConfiguration.NewPOSSummaryGatewayEnabled;
            _pollInterval = NewPOSSummaryConfiguration.NewPOSSummaryPollInterval;

        }
    }
}
