/*
 * Builds POS command XML from stored command settings and data, reading and writing settings, data
 * and types through an IPOSCommandRepository. Each repository method resolves that repository from
 * IocContainer on every call rather than holding one, so the container must be set up before any
 * use. GetCommand loads a command type's template. For each requested data type whose name appears
 * in that template, it fetches the data and GetPOSCommandDataFromObject turns it into text, which
 * replaces the name. Failures are logged and the name is blanked out.
 */
using System;
using RENVATEC.Utilities;
using System.Collections.Generic;
using System.IO;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Data.LiveLink;
using Brinofen.Common;
using Brinofen.Data.LiveLink.Interfaces;

namespace Brinofen.Services.LiveLink
{
    public static class POSCommandService
    {
        public static POSCommandData GetDataByType(String type)
        {
            // Passes null options to the two-argument overload.
            return GetDataByType(type, null);
        }

        public static POSCommandData GetDataByType(String type, String options)
        {
            // This is a fresh resolve on each call, and the overload above goes through this same
            // path.
            IPOSCommandRepository posCommandRepository = IocContainer.Resolve<IPOSCommandRepository>();
            return posCommandRepository.GetDataByType(type, options);
        }

        public static Boolean InsertData(POSCommandData commandData)
        {
            IPOSCommandRepository posCommandRepository = IocContainer.Resolve<IPOSCommandRepository>();
            return posCommandRepository.InsertData(commandData);
        }

        public static Boolean DeleteObsoleteData(Int32 daysBeforeObsolete, String type)
        {
            IPOSCommandRepository posCommandRepository = IocContainer.Resolve<IPOSCommandRepository>();
            return posCommandRepository.DeleteObsoleteData(daysBeforeObsolete, type);
        }

        public static POSCommandSettings GetSettingsByType(String type)
        {
            IPOSCommandRepository posCommandRepository = IocContainer.Resolve<IPOSCommandRepository>();
            return posCommandRepository.GetSettingsByType(type);
        }

        public static Boolean InsertSettings(POSCommandSettings commandSettings)
        {
            IPOSCommandRepository posCommandRepository = IocContainer.Resolve<IPOSCommandRepository>();
            return posCommandRepository.InsertSettings(commandSettings);
        }

        public static POSCommandType GetTypeByType(String type)
        {
            IPOSCommandRepository posCommandRepository = IocContainer.Resolve<IPOSCommandRepository>();
            return posCommandRepository.GetTypeByType(type);
        }

        public static Boolean InsertType(POSCommandType commandType)
        {
            IPOSCommandRepository posCommandRepository = IocContainer.Resolve<IPOSCommandRepository>();
            return posCommandRepository.InsertType(commandType);
        }

        /// <summary>
        /// Retrieves the Command Xml, with any custom command data points substituted into it.
        /// </summary>
        public static String GetCommand(String type, List<String> commandDataTypeList)
        {
            // Get the default settings for the command
            POSCommandSettings commandSettings = POSCommandService.GetSettingsByType(type);
            // A missing settings row or an empty template ends the build with a logged error and a
            // null result, so callers must check for null.
            if (commandSettings == null)
            {
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, MxLogger.EventId.Generic, 0, "POSCommandSettings", null, "Failed to get command settings for type:[{0}]", type);
                return null;
            }

            // If the settings are empty
            if (String.IsNullOrEmpty(commandSettings.CommandXML))
            {
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, MxLogger.EventId.Generic, 0, "POSCommandSettings", null, "Command XML for type:[{0}] is empty", type);
                return null;
            }

            // So now loop around the CommandDataList to get any overrides against the default
            foreach (String commandDataType in commandDataTypeList)
            {
                // If the command data contains the command data type
                if (commandSettings.CommandXML.Contains(commandDataType))
                {
                    // Run Command Data Get
                    POSCommandData commandData = GetDataByType(commandDataType);
                    if (commandData == null)
                    {
                        MxLogger.LogError(MxLogger.LogCategory.LiveLink, MxLogger.EventId.Generic, 0, "POSCommandData", null, "Failed to get command data of type:[{0}] for command type:[{1}]", commandDataType, type);
                        // On a failed lookup the token is stripped, e.g. <Cmd>{A}</Cmd> becomes
                        // <Cmd></Cmd>.
                        commandSettings.CommandXML = commandSettings.CommandXML.Replace(commandDataType, String.Empty);
                    }
                    else
                    {
                        // Replace
                        String posCommandData = GetPOSCommandDataFromObject(commandData);
                        if (posCommandData == null)
                        {
                            MxLogger.LogError(MxLogger.LogCategory.LiveLink, MxLogger.EventId.Generic, 0, "POSCommandData", null, "Failed to get internal command data of type:[{0}] for command type:[{1}]", commandDataType, type);
                            commandSettings.CommandXML = commandSettings.CommandXML.Replace(commandDataType, String.Empty);
                        }
                        else
                        {
                            // Matching is case-sensitive and ordinal, and Replace swaps every
                            // occurrence. Replacements run in list order on the changing string,
                            // so text inserted for one type can itself be matched by a later type
                            // in the list. Example: template <Cmd>{A}</Cmd> with list [{A}] and
                            // data x gives <Cmd>x</Cmd>.
                            commandSettings.CommandXML = commandSettings.CommandXML.Replace(commandDataType, posCommandData);
                        }
                    }
                }
            }

            // The substituted string is also left in the settings object's CommandXML property,
            // which this method rewrote in place.
            return commandSettings.CommandXML;
        }

        public static String GetPOSCommandDataFromObject(POSCommandData commandData)
        {
            String posCommandData = String.Empty;

            // Get the appropriate command data.
            if (!String.IsNullOrEmpty(commandData.CommandData))
            {
                // Inline CommandData wins over FilePath; the file is read only when CommandData is
                // null or empty.
                posCommandData = commandData.CommandData;
            }
            else if (!String.IsNullOrEmpty(commandData.FilePath))
            {
                // A FilePath that does not exist yields null with a warning, which GetCommand
                // treats as a failure and strips the token.
                if (!File.Exists(commandData.FilePath))
                {
                    MxLogger.LogWarning(MxLogger.LogCategory.LiveLink, MxLogger.EventId.Generic, 0, "POSCommandData", null, "Command data of type:[{0}] reference file:[{1}] does not exist", commandData.Type, commandData.FilePath);
                    return null;
                }

                //Load file into string
                using (TextReader tr = new StreamReader(commandData.FilePath))
                {
                    // An existing but empty file returns an empty string, not null, so GetCommand
                    // still takes the replace branch and the token becomes empty text.
                    posCommandData = tr.ReadToEnd();
                }
            }
            else
            {
                // With neither inline data nor a path, the method warns and returns null.
                MxLogger.LogWarning(MxLogger.LogCategory.LiveLink, MxLogger.EventId.Generic, 0, "POSCommandData", null, "Command data of type:[{0}] is empty", commandData.Type);
                return null;
            }

            // Return the correct command data
            return posCommandData;
        }

        public static POSCommandData GetDataByLikeCommand(string options)
        {
            IPOSCommandRepository posCommandRepository = IocContainer.Resolve<IPOSCommandRepository>();
            // Passes options straight to the repository and returns its result unchanged.
            return posCommandRepository.GetDataByLikeCommand(options);
        }
    }
}
