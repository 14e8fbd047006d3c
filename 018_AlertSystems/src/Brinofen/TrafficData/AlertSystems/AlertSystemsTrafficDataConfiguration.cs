/*
 * Sets up the base import settings for the Alert Systems traffic data import. The import type,
 * enabled flag, gateway flag and poll interval are copied from LiveLinkConfiguration once, when
 * the object is constructed.
 */
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;

namespace Brinofen.TrafficData.AlertSystems
{
    public class AlertSystemsTrafficDataConfiguration : ImportConfigurationBase
    {
        public AlertSystemsFileProcessor FileProcessor { get; set; }

        public AlertSystemsTrafficDataConfiguration() : base()
        {
            base._importType = LiveLinkImportType.AlertSystemsTrafficData;
            base._enabled = LiveLinkConfiguration.AlertSystemsTrafficDataFileTransferEnabled;
            base._gatewayEnabled = LiveLinkConfiguration.AlertSystemsGatewayEnabled;
            base._pollInterval = LiveLinkConfiguration.AlertSystemsTrafficDataPollInterval;
        }
    }
}
