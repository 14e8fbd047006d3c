/*
 * Creates the schema for the MxDEM transaction repository and inserts rows through it.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class MxDEMTransactionService
    {
        public static void CreateSchema()
        {
            IocHelper.BreezeFactory.GetMxDEMTransactionRepository().CreateSchema();
        }

        public static bool InsertRecord(MxDEMType type, 
            int iD, 
            DateTime pollDate, 
            int posId, 
            short shift, 
            short operatorID)
        {
            // Splits pollDate into two values. A time of day of 14:05:30 becomes the code's fixed
            // base day at 14:05:30, while pollDate.Date keeps the calendar day at midnight. The
            // type goes in as its member name.
            var time = new DateTime(1899, 12, 30) + pollDate.TimeOfDay;
            return IocHelper.BreezeFactory.GetMxDEMTransactionRepository().InsertRecord(type.ToString(), iD, pollDate.Date, time, posId, shift, operatorID);
        }
    }
}
