/*
 * Forwards a date and record type string to the voids repository and returns its VoidsList.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class VoidsService
    {
        public static VoidsList GetVoids(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetVoidsRepository().GetVoidsList(date, recordType);
        }
    }
}
