/*
 * Contract for reading and storing POS command data, settings and types. Each kind is looked up by
 * its type string and inserted with a bool result, and settings can also be fetched by id. Data
 * has two further members: an options-based lookup, and DeleteObsoleteData, which takes a day
 * count and a type.
 */
using System;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.Data.LiveLink.Interfaces
{
    /// <summary>
    /// POS command templates and their data (tbPOSCommandData/Settings/Type).
    /// </summary>
    public interface IPOSCommandRepository
    {
        POSCommandData GetDataByType(String type);
        POSCommandData GetDataByType(String type, String options);
        POSCommandData GetDataByLikeCommand(string options);
        bool InsertData(POSCommandData commandData);
        bool DeleteObsoleteData(int daysBeforeObsolete, String type);
        POSCommandSettings GetSettingsByType(String type);
        POSCommandSettings GetSettingsByID(Int32 posCommandSettingsID);
        bool InsertSettings(POSCommandSettings commandSettings);
        POSCommandType GetTypeByType(String type);
        bool InsertType(POSCommandType commandType);
    }
}
