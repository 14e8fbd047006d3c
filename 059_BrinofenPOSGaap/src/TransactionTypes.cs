namespace Brinofen.BusinessObjects.Enums
{
    /// <summary>
    /// GAAP transaction types (the TRANTYPE column of its TRANSACTIONS table); cashier open/close rows are the
    /// ones Gaap.GetCashierRecordsByShift asks for.
    /// </summary>
    internal enum TransactionTypes
    {
        Cashier = 3
    }
}
