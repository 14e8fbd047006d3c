/*
 * Scans the configured POSixml folder for export XML files and processes at most a configured
 * number of them per call. For each file it builds a POSixmlPOS and runs ProcessExport. It then
 * archives the file to the "Archive" subfolder, or to the "Error" subfolder if processing threw,
 * and sleeps before the next file. Archive and Error cleanup runs only when the call covered every
 * matching file.
 */
using System;
using System.IO;
using Brinofen.Common.POSixml;
using RENVATEC.Utilities;
using System.Threading;
using Brinofen.POS.Common;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.POSixml
{
    public class POSixmlImport
    {
        #region Methods

        /// <summary>
        /// Entry point for one polling pass. Because cleanup depends on the batch result, a backlog
        /// larger than the per-call limit postpones deletion of obsolete archive and error files.
        /// </summary>
        public void ProcessExportXmlFiles()
        {
            // True means the folder had no matching files, or every matching file fit in this
            // batch. Failed files still count as finished, since they were moved to the Error
            // folder.
            if (ProcessTranExportXmlFiles())
            {
                // Removes old archives first, then old error copies, each with its own day count
                // from configuration.
                XMLFilesService.DeleteArchivedXmlFiles(
                Path.Combine(POSixmlConfiguration.POSixmlFilePath, "Archive"),
                POSixmlConfiguration.POSixmlArchiveDaysBeforeObsolete
                );

                XMLFilesService.DeleteArchivedXmlFiles(
                Path.Combine(POSixmlConfiguration.POSixmlFilePath, "Error"),
                POSixmlConfiguration.POSixmlErrorDaysBeforeObsolete);
            }
        }

        /// <summary>
        /// Returns false only when the file count exceeded the per-call limit.
        /// </summary>
        private bool ProcessTranExportXmlFiles()
        {
            FileInfo[] fileInfoList = XMLFilesService.GetXmlFileList(
                POSixmlConfiguration.POSixmlFilePath, POSixmlConfiguration.POSixmlTLDExportXMLFileMask);

            if (fileInfoList == null || fileInfoList.Length == 0)
            {
                return true;
            }

            // Example: 35 matching files and a limit of 20 process files 0–19 and return false. A
            // limit of 0 or less processes nothing and also returns false.
            int fileIndex = fileInfoList.Length;
            bool allFilesFinished = true;

            if (fileIndex > POSixmlConfiguration.POSixmlNumberOfFilePerProcess)
            {
                fileIndex = POSixmlConfiguration.POSixmlNumberOfFilePerProcess;
                allFilesFinished = false;
            }

            for (int i = 0; i < fileIndex; i++)
            {
                bool success = true;
                try
                {
                    // The status written back through the ref argument is not inspected here. Only
                    // an exception marks the file as failed.
                    POSixmlPOS emsPOS = new POSixmlPOS(fileInfoList[i].FullName);
                    POSixmlBase.StatusType status = POSixmlBase.StatusType.Success;
                    emsPOS.ProcessExport(ref status);
                }
                catch (Exception e)
                {
                    // Reports under the current entity id with the file name and full exception
                    // text, then lets the loop continue with the next file.
                    POSHelper.OnError(
                        modLiveLink.GetEntityId(),
                        "TLD Process Error",
                        string.Format("File: {0}. Exception: {1}", fileInfoList[i].Name, e.ToString()),
                        "Exception occurred processing xml data. Exception: {0}",
                        e.ToString());
                    success = false;
                }
                finally
                {
                    // Runs whether or not processing threw, so every file handled in the loop is
                    // archived one way or the other. Only successful files honour the compression
                    // setting.
                    if (success)
                    {
                        XMLFilesService.ArchiveXmlFile(
                            fileInfoList[i],
                            Path.Combine(POSixmlConfiguration.POSixmlFilePath, "Archive"),
                            POSixmlConfiguration.POSixmlCompressArchiveTLD);
                    }
                    else
                    {
                        XMLFilesService.ArchiveXmlFile(
                            fileInfoList[i],
                            Path.Combine(POSixmlConfiguration.POSixmlFilePath, "Error"));
                    }
                }
                // Milliseconds to wait after each file, 100 by default, so a full batch of 20
                // takes at least two seconds.
                Thread.Sleep(POSixmlConfiguration.POSixmlFileProcessDelay);
            }
            return allFilesFinished;
        }
        #endregion

    }
}
