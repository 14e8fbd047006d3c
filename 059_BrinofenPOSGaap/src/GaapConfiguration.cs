/*
 * Loads the Gaap import settings from the shared live-link configuration properties and links a
 * Gaap import object to the base configuration. Assigning Import moves the process-date event
 * subscription from the old object to the new one. Each date the linked import raises then passes
 * through to SetProcessDate.
 */
using Brinofen.LiveLink.Interface;

using Properties = global::Brinofen.POS.Common.LiveLinkConfiguration;

namespace Brinofen.POS.Gaap
{
    public class GaapConfiguration : ImportConfigurationBase
    {
        private Gaap _import;

        public GaapConfiguration()
            : base()
        {
            _importType = LiveLinkImportType.Gaap;

            _enabled = Properties.GaapEnabled;
            _gatewayEnabled = Properties.GaapGatewayEnabled;
            _pollInterval = Properties.GaapPollInterval;
            PreviousDaysToCheck = Properties.GaapPreviousDaysToCheck;
            PreviousDaysToIncludeInProcess = Properties.GaapPreviousDaysToIncludeInProcess;
            ConnectionString = Properties.GaapConnectionString;
            ServiceTypeMapping = Properties.GaapServiceTypeMapping;

            _import = null; // Default to no import object

        }
        public int PreviousDaysToCheck { get; set; }
        public int PreviousDaysToIncludeInProcess { get; set; }
        public string ConnectionString { get; set; }
        public string ServiceTypeMapping { get; set; }

        public Gaap Import
        {
            get { return _import; }
            set
            {
                // The old object is unhooked before it is replaced, so a discarded import no
                // longer pushes dates into this configuration.
                if (_import != null)
                    _import.ProcessDateEventChanged -= new ILiveLinkCore.ProcessDateChangedEventEventHandler(this.Import_ProcessDateEventChanged);

                _import = value;

                // Assigning null leaves no subscription in place.
                if (_import != null)
                    _import.ProcessDateEventChanged += new ILiveLinkCore.ProcessDateChangedEventEventHandler(this.Import_ProcessDateEventChanged);
            }
        }

        private void Import_ProcessDateEventChanged(object sender, ProcessDateEventArgs e)
        {
            SetProcessDate(e.ProcessDate);
        }
    }
}
