/*
 * Registers the POSixml feed as a LiveLink import, copying its type, enabled and gateway flags and
 * poll interval from LiveLinkConfiguration into base-class fields.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.LiveLink.Interface;
using Brinofen.Common.POSixml;
using Brinofen.POS.Common;
using Brinofen.Services.LiveLink;
using System.Data.SqlClient;
using RENVATEC.Utilities;
using System.Windows.Forms;

namespace Brinofen.POS.POSixml
{
    public class POSixmlImportConfiguration : ImportConfigurationBase
    {
        /// <summary>
        /// Not assigned by the constructor, so it stays null until a caller sets it.
        /// </summary>
        public POSixmlImport Import
        {
            get;
            set;
        }
        public POSixmlImportConfiguration()
            : base()
        {
            _importType = LiveLinkImportType.POSixml;
            _enabled = LiveLinkConfiguration.POSixmlEnabled;
            _gatewayEnabled = LiveLinkConfiguration.POSixmlGatewayEnabled;
            _pollInterval = LiveLinkConfiguration.POSixmlPollInterval;
        }
    }
}
