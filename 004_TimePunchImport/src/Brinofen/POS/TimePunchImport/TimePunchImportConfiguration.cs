/*
 * Supplies the import base settings for the time-punch import from LiveLinkConfiguration (import
 * type, enabled and gateway-enabled flags, and poll interval) and carries a settable
 * TimePunchImportPOS instance.
 */
using Brinofen.POS.Common;
using Brinofen.LiveLink.Interface;

namespace Brinofen.POS.TimePunchImport
{
	public class TimePunchImportConfiguration : ImportConfigurationBase
	{
		public TimePunchImportConfiguration()
		{
			_importType = LiveLinkImportType.TimePunchImport;
			_enabled = LiveLinkConfiguration.TimePunchImportEnabled;
			_gatewayEnabled = LiveLinkConfiguration.TimePunchImportGatewayEnabled;
			_pollInterval = LiveLinkConfiguration.TimePunchImportPollInterval;
		}

		public TimePunchImportPOS Import { get; set; }
	}
}
