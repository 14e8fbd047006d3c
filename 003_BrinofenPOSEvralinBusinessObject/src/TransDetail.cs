using Brinofen.Common.Domain;
using System.Windows.Forms;
using RENVATEC.Utilities;
using Brinofen.POS.Common;
using Brinofen.Common.Collections;
using Brinofen.Common;
using Brinofen.Common.Data;
using System.Resources;

namespace Brinofen.POS.Evralin.BusinessObjects
{
}
