/*
 * Names the data retrieval method, the summary kind and the summary record categories used when
 * report rows are written.
 */
namespace Brinofen.NewPOS
{
    enum NewPOSDataRetrievalMethod
    {
        XMLRPC,
        NewCMU
    }

    enum SummaryType
    {
        Update,
        Close
    }

    enum SummaryRecordType
    {
        Summary,
        Item,
        Control,
        Service,
        Product,
        Event,
    }
}
