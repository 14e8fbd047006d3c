using System;
using System.Data;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Data.LiveLink.Interfaces;

namespace Brinofen.Data.LiveLink
{
    public partial class POSCommandRepository : IPOSCommandRepository
    {
        /// <summary>
        /// Retrieves the latest POSCommandData for given Type
        /// </summary>
        /// <param name="type">POS Command type</param>
        /// <returns>POS command data</returns>
        public POSCommandData GetDataByType(String type)
        {
            // Options are not part of the lookup, so this overload passes null.
            return GetDataByType(type, null);
        }

        /// <summary>
        /// Retrieves the latest POSCommandData for given Type; options are not used in the lookup
        /// </summary>
        /// <param name="type">POS Command type</param>
        /// <param name="options">POS Command options</param>
        /// <returns>POS command data</returns>
        public POSCommandData GetDataByType(String type, String options)
        {
            POSCommandData commandData = null;

            // The reader owns its connection, and disposing it here closes the connection. A null
            // reader from a swallowed error would throw here.
            using (IDataReader dr = SelectPOSCommandDataByType_Reader(type))
            {
                // Only the first row is read. That row is the latest ApplyDate because of the DESC
                // order in the query.
                if (dr.Read())
                    commandData = new POSCommandData(dr);
            }
            return commandData;
        }

        /// <summary>
        /// Retrieves the latest POSCommandData whose command data matches the given LIKE pattern
        /// </summary>
        /// <param name="options">pattern matched against the command data</param>
        /// <returns>POS command data</returns>
        public POSCommandData GetDataByLikeCommand(string options)
        {
            POSCommandData commandData = null;

            // Any wildcards must already be in the argument. The newest matching row is returned.
            using (IDataReader dr = SelectPOSCommandDataByCommandLikeData_Reader(options))
            {
                if (dr.Read())
                    commandData = new POSCommandData(dr);
            }
            return commandData;
        }

        /// <summary>
        /// Inserts a POSCommandData to DB
        /// </summary>
        /// <param name="commandData">the POS command data to be inserted</param>
        public bool InsertData(POSCommandData commandData)
        {
            // ld stays 0 unless the database returned an identity, so ld > 0 serves as the success
            // test.
            int ld = 0;
            InsertPOSCommandData(out ld, commandData.Type, commandData.Options, commandData.CommandData,
                commandData.FilePath, commandData.ApplyDate, commandData.DateAdded);
            if (ld > 0)
            {
                // The generated id is written back into the caller's object only on success.
                commandData.POSCommandDataID = ld;
                return true; // Success
            }
            else return false; // Error occurred
        }

        /// <summary>
        /// Deletes POSCommandData that are obsolete
        /// </summary>
        /// <param name="daysBeforeObsolete">days before the data become obsolete</param>
        /// <param name="type">the type of data to be deleted</param>
        public bool DeleteObsoleteData(int daysBeforeObsolete, String type)
        {
            // Example: with daysBeforeObsolete = 7 on the 10th at 15:00, the cutoff is the 3rd at
            // 00:00. Rows dated before that cutoff become candidates for deletion.
            DateTime deleteDate = DateTime.Now;
            deleteDate = deleteDate.AddDays(-daysBeforeObsolete);
            // Truncating to midnight keeps the whole cutoff day. Without it, the time of day at
            // which this runs would shift the boundary.
            DateTime minDeleteDate = deleteDate.Date;
            POSCommandDataList commandDataList = null;
            // The purge happens only when at least one row dated on or after the cutoff exists, so
            // a type never loses its last data. The list's constructor consumes the reader.
            commandDataList = new POSCommandDataList(SelectPOSCommandDataByDate_Reader(minDeleteDate, type));
            if (commandDataList != null && commandDataList.Count > 0)
            {
                // The deleted row count is ignored. The method returns true once newer data was
                // found, even if nothing older existed.
                DeletePOSCommandDataByDate(minDeleteDate, type);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Retrieves a POSCommandSettings for given active Type
        /// </summary>
        /// <param name="type">POS Command type</param>
        /// <returns>POS command settings</returns>
        public POSCommandSettings GetSettingsByType(String type)
        {
            POSCommandSettings commandSettings = null;

            // The first joined row is returned. When several settings share a type, which row
            // comes first is not fixed, because the query has no ORDER BY.
            using (IDataReader dr = SelectPOSCommandSettingByType_Reader(type))
            {
                if (dr.Read())
                    commandSettings = new POSCommandSettings(dr);
            }
            return commandSettings;
        }

        /// <summary>
        /// Retrieves a POSCommandSettings for a given id
        /// </summary>
        /// <param name="posCommandSettingsID">POS Command Settings Id</param>
        /// <returns>POS command settings</returns>
        public POSCommandSettings GetSettingsByID(Int32 posCommandSettingsID)
        {
            POSCommandSettings commandSettings = null;

            using (IDataReader dr = SelectPOSCommandSettings_Reader(posCommandSettingsID))
            {
                if (dr.Read())
                    commandSettings = new POSCommandSettings(dr);
            }
            return commandSettings;
        }

        /// <summary>
        /// Inserts or updates a POS Command Settings XML in settings table
        /// </summary>
        /// <param name="commandSettings">the POS Command Settings object to be saved</param>
        public bool InsertSettings(POSCommandSettings commandSettings)
        {
            // Chooses between insert and update by looking for an existing row with the same id.
            // The lookup and the write are separate calls without a shared transaction.
            POSCommandSettings existingCommandSettings = GetSettingsByID(commandSettings.POSCommandSettingsID);
            int retVal = 0;
            if (existingCommandSettings == null) retVal = InsertPOSCommandSettings(commandSettings.POSCommandSettingsID, commandSettings.POSCommandTypeID, commandSettings.Description, commandSettings.CommandXML);
            else retVal = UpdatePOSCommandSettings(commandSettings.POSCommandSettingsID, commandSettings.POSCommandTypeID, commandSettings.Description, commandSettings.CommandXML);
            // Success means at least one row was affected. An update of a row that vanished after
            // the lookup gives false.
            return retVal > 0;
        }

        /// <summary>
        /// Retrieves a POSCommandType for given type using its string value
        /// </summary>
        /// <param name="type">POS Command type(string)</param>
        /// <returns>POS command type object</returns>
        public POSCommandType GetTypeByType(String type)
        {
            POSCommandType commandType = null;
            using (IDataReader dr = SelectPOSCommandTypeByType_Reader(type))
            {
                if (dr.Read())
                    commandType = new POSCommandType(dr);
            }
            return commandType;
        }

        /// <summary>
        /// Inserts or updates a POS Command Type in DB
        /// </summary>
        /// <param name="commandType">the POS Command Type to be saved</param>
        public bool InsertType(POSCommandType commandType)
        {
            // An existing row is detected by its Type name, but the update targets
            // POSCommandTypeID. If the given id differs from the stored row's id, the update
            // affects a different row or none.
            POSCommandType existingCommandType = GetTypeByType(commandType.Type);
            int retVal = 0;
            // POSCommandTypeID is nullable and .Value is read directly, so a type without an id
            // throws here.
            if (existingCommandType == null) retVal = InsertPOSCommandType(commandType.POSCommandTypeID.Value, commandType.Type, commandType.Description);
            else retVal = UpdatePOSCommandType(commandType.POSCommandTypeID.Value, commandType.Type, commandType.Description);
            return retVal > 0;

        }
    }
}
