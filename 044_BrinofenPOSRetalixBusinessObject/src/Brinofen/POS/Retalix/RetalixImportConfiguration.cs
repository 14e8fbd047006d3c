using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.POS.Retalix
{
  /// <summary>
  /// Holds the configuration values of the Retalix import; the core's poll loop runs Import.ProcessData.
  /// </summary>
  public class RetalixImportConfiguration : ImportConfigurationBase
  {
    /// <summary>
    /// Enabled flags and poll interval are read once at construction.
    /// </summary>
    public RetalixImportConfiguration()
    {
      _importType = LiveLinkImportType.Retalix;
      _enabled = LiveLinkConfiguration.RetalixEnabled;
      _gatewayEnabled = LiveLinkConfiguration.RetalixGatewayEnabled;
      _pollInterval = LiveLinkConfiguration.RetalixPollInterval;
    }

    /// <summary>
    /// Gets and sets the import
    /// </summary>
    public RetalixPOS Import { get; set; }
  }
}
