/*
 * Uploads Alert Systems traffic counts. ProcessTrafficDataFiles lists up to the configured number
 * of matching files in the configured folder and turns each CSV into a TrafficDataEntryList
 * through PackageTrafficData. It serializes that list to XML, zips it and sends it with the stored
 * credentials to LiveLinkWebService.SaveTrafficData. Each file is then moved into an Archive or
 * Errors subfolder depending on the outcome. ClearObsoleteDataFiles prunes those subfolders at the
 * end of any run that found files.
 */
using RENVATEC.Utilities;
using Brinofen.BusinessObjects;
using Brinofen.POS.Common;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using System.Xml;
using RENVATEC.Utilities.RENVATECUtils;
using Brinofen.POS.Common.eRetailer;
using Brinofen.Services.LiveLink;
using Xceed.Compression;
using Brinofen.LiveLink.Interface;

namespace Brinofen.TrafficData.AlertSystems
{
    /// <summary>
    /// Looks for Alert system traffic data files and uploads the data to the MxLiveLink Traffic data endpoint
    /// </summary>
    public class AlertSystemsFileProcessor
    {
        /// <summary>
        /// Stores the credentials and service used for every upload; the private setters mean they
        /// change only here.
        /// </summary>
        public AlertSystemsFileProcessor(string uniqueId, string sessionKey, Int32 entityId, LiveLinkWebService liveLinkWebService)
        {
            this.UniqueId = uniqueId;
            this.SessionKey = sessionKey;
            this.EntityId = entityId;
            this.LiveLinkWebService = liveLinkWebService;
        }

        public String UniqueId { get; private set; }

        public String SessionKey { get; private set; }

        public Int32 EntityId { get; private set; }

        public LiveLinkWebService LiveLinkWebService { get; private set; }

        public void ProcessTrafficDataFiles ()
        {
            // Folder and mask are read on every call, so changed settings apply from the next run.
            // GetFiles with a pattern searches only the top directory, so the Archive and Errors
            // subfolders are never picked up again.
            var directory = new DirectoryInfo(AlertSystemsConfiguration.AlertSystemsTrafficDataFilePath);
            IEnumerable<FileInfo> fileList = directory.GetFiles(AlertSystemsConfiguration.AlertSystemsTrafficDataFileMask);

            // Files beyond the cap stay in place and are taken on later runs, because each handled
            // file is moved out of the folder.
            fileList = fileList.Take(AlertSystemsConfiguration.AlertSystemsMaxFilesPerProcess);

            // Returning here skips ClearObsoleteDataFiles, so old files are pruned only on runs
            // that had at least one file to process.
            if (fileList == null || fileList.Count() <= 0)
            {
                MxLogger.LogInformation(MxLogger.LogCategory.AlertSystemsTrafficData, "No AlertSystems traffic data files to process");
                return;
            }

            foreach (var file in fileList)
            {
                // Each file has its own try block, so a parse, serialization or network failure
                // moves only that file to Errors and the loop continues.
                try
                {
                    TrafficDataEntryList entries = this.PackageTrafficData(file);

                    XmlSerializer ser = new System.Xml.Serialization.XmlSerializer(typeof(TrafficDataEntryList));
                    using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
                    {
                        ser.Serialize(ms, entries);
                        // The body is the zipped XML bytes; EntityId here is the processor's own
                        // value, separate from the EntityID that each row carries.
                        LiveLinkResponse retst = this.LiveLinkWebService.SaveTrafficData(this.UniqueId, this.SessionKey, this.EntityId, mod_RENVATEC_Compression.CompressByteArray(ms.ToArray(), CompressionFormat.Zip, CompressionMethod.Deflated));

                        if (retst.ResponseCode == LiveLinkResponseCode.Success)
                        {
                            // Moving the file out of the watched folder stops it from being sent
                            // again; the "Archive" name must match the path pruned in
                            // ClearObsoleteDataFiles.
                            ManageFiles.ArchiveFile(file.FullName, ManageFiles.ArchiveFolderStyle.InSubFolder, ManageFiles.ArchiveFileNameStyle.DateTimePostHourMinute, "Archive");
                        }
                        else
                        {
                            MxLogger.LogError(MxLogger.LogCategory.AlertSystemsTrafficData, "Error occurred processing AlertSystems traffic data file: {0} Response: {1}", file.FullName, retst.ResponseString);
                            // A failed response is not retried; the file goes to Errors like a
                            // thrown exception would.
                            ManageFiles.ArchiveFile(file.FullName, ManageFiles.ArchiveFolderStyle.InSubFolder, ManageFiles.ArchiveFileNameStyle.DateTimePostHourMinute, "Errors");
                        }
                    }
                }
                catch (Exception exc)
                {
                    MxLogger.LogError(MxLogger.LogCategory.AlertSystemsTrafficData, "Exception occurred processing AlertSystems traffic data file: {0} Error: {1}", file.FullName, exc.ToString());
                    ManageFiles.ArchiveFile(file.FullName, ManageFiles.ArchiveFolderStyle.InSubFolder, ManageFiles.ArchiveFileNameStyle.DateTimePostHourMinute, "Errors");
                }

            }

            AlertSystemsFileProcessor.ClearObsoleteDataFiles();

        }

        /// <summary>
        /// Treats the first line as a header, then reads hour, day, month and year from the first
        /// four columns and count and entity id from the end, so any middle columns are ignored.
        /// Rows with a zero count are dropped. For example, hour 14 gives a BusinessDay at 14:00
        /// and ReadingMinutes 840. A short row, a non-numeric field or an impossible date throws,
        /// and the whole file then goes to Errors with nothing sent.
        /// </summary>
        private TrafficDataEntryList PackageTrafficData (FileInfo file)
        {
            TrafficDataEntryList tde = new TrafficDataEntryList();

            using (StreamReader reader = new StreamReader(file.FullName))
            {
                // For an empty file this reads nothing, the loop does not run, and an empty list
                // is still serialized and uploaded.
                reader.ReadLine();                              // skip the header row

                while (!reader.EndOfStream)
                {
                    var values = reader.ReadLine().Split(',');

                    int hour = int.Parse(values[0]);

                    int day = int.Parse(values[1]);
                    int month = int.Parse(values[2]);
                    int year = int.Parse(values[3]);

                    // Indexed from the end so that extra columns in the middle of a row do not
                    // shift the count or the entity id.
                    int count = int.Parse(values[values.Length - 3]);

                    int.Parse(values[values.Length - 2]);

                    // Parsed as an int and then widened, so an id outside the int range fails the
                    // row and the file.
                    long posEntityId = int.Parse(values[values.Length - 1]);

                    if (count != 0)         // only save if the count is non zero
                    {
                        tde.Add(new TrafficDataEntry()
                        {
                            EntityID = posEntityId,
                            BusinessDay = new DateTime(year, month, day, hour, 0, 0),
                            ReadingMinutes = hour * 60,
                            TrafficCount = count,
                        });
                    }
                }
            }
            return tde;
        }

        /// <summary>
        /// Deletes old files from the Archive and Errors subfolders using their separate day
        /// limits. Errors are logged and not rethrown, so a failure here does not affect the
        /// uploads already done.
        /// </summary>
        private static void ClearObsoleteDataFiles()
        {
            // Delete obsolete traffic data files every time we run at available interval
            try
            {
                // These subfolder names must stay in step with the names passed to
                // ManageFiles.ArchiveFile above.
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(AlertSystemsConfiguration.AlertSystemsTrafficDataFilePath, "Archive"), Convert.ToInt32(AlertSystemsConfiguration.AlertSystemsArchiveDaysBeforeObsolete));
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(AlertSystemsConfiguration.AlertSystemsTrafficDataFilePath, "Errors"), Convert.ToInt32(AlertSystemsConfiguration.AlertSystemsErrorDaysBeforeObsolete));
            }
            catch (Exception exc)
            {
                MxLogger.LogError(MxLogger.LogCategory.AlertSystemsTrafficData, "Exception occurred deleting obsolete Alert Systems traffic data files. Exception: {0}", exc.ToString());
            }
        }



    }
}
