/*
 * Fetches transactions of one type for a day and converts each into a Pickup, NoSales or Loan
 * record stamped with the caller's entity id. Each record method calls its matching
 * Get*TransactionsByDay method, which passes a one-letter code and a type name to
 * TransactionRepository.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.POS.Obrerix.Data;

namespace Brinofen.POS.Obrerix.Services
{
    public class TransactionService
    {
        public static List<Pickup> GetPickupRecordsByDay(int entityId, DateTime date)
        {
            // Select keeps the repository's order and makes one record per transaction, so a day
            // with none gives an empty list.
            return GetPickupTransactionsByDay(date).Select(
                    trans => new Pickup(trans, entityId)).ToList();
        }

        public static List<NoSales> GetNoSalesRecordsByDay(int entityId, DateTime date)
        {
            return GetNoSalesTransactionsByDay(date).Select(
                    trans => new NoSales(trans, entityId)).ToList();
        }

        public static List<Loan> GetLoanRecordsByDay(int entityId, DateTime date)
        {
            return GetLoanTransactionsByDay(date).Select(
                    trans => new Loan(trans, entityId)).ToList();
        }

        public static TransactionList GetPickupTransactionsByDay(DateTime date)
        {
            return TransactionRepository.GetTransactionsByDayAndType(date, "P", "DrawerSkim");
        }

        public static TransactionList GetLoanTransactionsByDay(DateTime date)
        {
            return TransactionRepository.GetTransactionsByDayAndType(date, "L", "DrawerLoan");
        }

        public static TransactionList GetNoSalesTransactionsByDay(DateTime date)
        {
            return TransactionRepository.GetTransactionsByDayAndType(date, "N", "NoSales");
        }
    }
}
