/*
 * Creates the transaction storage schema and inserts a typed record keyed by id, date, time, POS,
 * shift and operator, returning a bool.
 */
using System;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IMxDEMTransactionRepository
    {
        void CreateSchema();
        bool InsertRecord(string type, int iD, DateTime date, DateTime time, int posId, short shift
            , short operatorID);
    }
}
