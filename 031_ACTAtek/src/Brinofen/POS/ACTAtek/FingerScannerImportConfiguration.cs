using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.ACTAtek
{
    /// <summary>
    /// Registers the ACTAtek clock with the scheduler; the poll runs it with the other POS imports
    /// through the core's CompositePOS, which creates FingerScanner.
    /// </summary>
    public class FingerScannerImportConfiguration : ImportConfigurationBase
    {
        public FingerScannerImportConfiguration()
        {
            _importType = LiveLinkImportType.ACTAtek;
            _enabled = LiveLinkConfiguration.ACTAtekFingerScannerEnabled;
            _gatewayEnabled = FingerScannerConfiguration.ACTAtekFingerScannerGatewayEnabled;
            _pollInterval = FingerScannerConfiguration.ACTAtekFingerScannerPollInterval;
        }
    }
}
