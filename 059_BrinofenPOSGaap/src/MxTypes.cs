namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// Transaction-id prefixes by source (Gaap.GetEndOfDayTransactionID puts the value in front of the node and
    /// completion time, so it must stay one or two digits).
    /// </summary>
    internal static class MxTypes
    {
        internal enum TransactionVersion
        {
            GAAP = 1
        }
    }
}
