/*
 * Persistence states stored as ints in a record's Flag; the builders mark new records
 * NotPersisted, which is 2.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common.Base.BusinessObjects;
using RENVATEC.Utilities;

namespace Brinofen.POS.HomeService
{
    enum TransactionStatusEnum
    {
        Updated = 0,
        Persisted = 1,
        NotPersisted = 2
    }
}
