/*
 * Reads and updates the store record through StoreInfo. It gets the entity ID, sets a status byte,
 * and reads or writes the last-date value, which is stored as a string and converted to and from
 * DateTime here.
 */
using System;
using System.Data;

using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Data.LiveLink;

namespace Brinofen.Services.LiveLink
{
    public class StoreInfoService
    {
        public static Int32 GetEntityId()
        {
            int iEntityId = 0;

            using (IDataReader rdr = StoreInfo.GetEntityId_Reader())
            {
                // Only the first row is used, and its StoreID is returned; a reader with no rows
                // gives 0.
                if (rdr.Read())
                {
                    Store oStore = new Store(rdr);
                    return oStore.StoreID;
                }
            }
            return iEntityId;
        }

        public static bool UpdateStatus(Byte status)
        {
            // Any count above zero counts as success, while zero or a negative count gives false.
            if (StoreInfo.UpdateStatus(status) > 0)
            {
                return true;
            }

            return false;
        }

        public static DateTime? GetLastDate()
        {
            string sLastDate = StoreInfo.GetLastDateStoreInfo_Scalar();

            if(String.IsNullOrEmpty(sLastDate))
            {
                return null;
            }
            else
            {
                // DateTime.Parse uses the current culture and throws FormatException for text it
                // cannot read.
                return DateTime.Parse(sLastDate);
            }
        }

        public static Int32 UpdateLastDate(DateTime lastDate)
        {
            // The fixed format uses a 24-hour clock, so 2:05:09 PM is written as 14:05:09, with no
            // fractional seconds.
            return StoreInfo.UpdateLastDateStoreInfo(lastDate.ToString("yyyy-MM-dd HH:mm:ss"));
        }
    }
}
