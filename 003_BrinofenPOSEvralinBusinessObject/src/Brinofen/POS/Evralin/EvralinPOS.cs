/*
 * Runs one poll of the Evralin import for an entity. DataProcess lists the export files and hands
 * each one to ProcessFile. It then archives the file by the outcome and, after the loop, prunes
 * old files from both archive folders. ProcessFile builds the cache and the order, clock-record
 * and drawer lists before any SalesMainService call. A malformed file therefore throws in Load or
 * in a constructor before anything is written for it.
 */
using System;
using System.IO;
using System.Xml;
using Brinofen.Common.Data;
using Brinofen.POS.Evralin.BusinessObjects;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;
using RENVATEC.Utilities.RENVATECUtils;
using SalesMainService = Brinofen.POS.Evralin.Services.SalesMainService;

namespace Brinofen.POS.Evralin
{
    /// <summary>
    /// The Evralin import: each poll takes the Evralin XML exports in EvralinXmlFilePath (at most
    /// EvralinNumberOfFilesToProcess), writes the day open, orders, clock records and drawers of each
    /// into tbSalesMain, and moves the file to Archive, or to Errors when it could not be read or
    /// written.
    /// </summary>
    public class EvralinPOS
    {
        public void DataProcess(int entityId)
        {
            FileInfo[] files = XMLFilesService.GetXmlFileList(EvralinConfiguration.EvralinXmlFilePath, EvralinConfiguration.EvralinXmlFileMask);
            // With no files the method returns before the clean-up at the end, so old archived
            // files are pruned only on polls that find at least one export.
            if (files == null || files.Length == 0)
            {
                MxLogger.LogInformation(MxLogger.LogCategory.Polling, "No Evralin files to process");
                return;
            }

            int filesProcessed = 0;
            foreach (FileInfo file in files)
            {
                // Each file starts with Archive as its target, and a false result or an exception
                // switches it to Errors. ArchiveFile runs for every file whatever the outcome;
                // only the folder name differs.
                string archiveFolder = "Archive";
                try
                {
                    if (!ProcessFile(file, entityId))
                        archiveFolder = "Errors";
                }
                catch (Exception ex)
                {
                    archiveFolder = "Errors";
                    MxLogger.LogError(MxLogger.LogCategory.Polling, "Exception occurred processing Evralin file: {0} Error: {1}", file.FullName, ex.ToString());
                }
                ManageFiles.ArchiveFile(file.FullName, ManageFiles.ArchiveFolderStyle.ArchiveFolderWithinFilePath, ManageFiles.ArchiveFileNameStyle.DateTimeStampFileName, archiveFolder);

                // Failed files count too. The increment comes before the comparison, so with the
                // default of 5 the loop stops after the fifth file. A setting of 0 or less still
                // handles one file, because 1 >= 0 breaks after the first.
                if (++filesProcessed >= EvralinConfiguration.EvralinNumberOfFilesToProcess) break;
            }

            // The Archive and Errors subfolders of the export folder are pruned with the same
            // DaysBeforeObsolete age.
            XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(EvralinConfiguration.EvralinXmlFilePath, "Archive"), EvralinConfiguration.DaysBeforeObsolete);
            XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(EvralinConfiguration.EvralinXmlFilePath, "Errors"), EvralinConfiguration.DaysBeforeObsolete);
        }

        /// <summary>
        /// One export: its lookups (the cache), its business date, and orders/order,
        /// clockrecords/clockrecord and drawers/drawer under the root element.
        /// </summary>
        private static bool ProcessFile(FileInfo file, int entityId)
        {
            XmlDocument document = new XmlDocument();
            document.Load(file.FullName);
            XmlElement root = document.DocumentElement;
            EvralinDataCache cache = new EvralinDataCache(root);
            // A missing or unreadable businessdate falls back to MxConstants.DATETIME_NULL, which
            // is then passed to both the day open and the clock-record insert.
            DateTime businessDay = DataHelper.TryGetValueFromNode<DateTime>(root, "businessdate", MxConstants.DATETIME_NULL);

            OrderList orders = new OrderList();
            foreach (XmlNode node in root.SelectNodes("orders/order"))
                orders.Add(new Order(node, cache));
            ClockRecordList clockRecords = new ClockRecordList();
            foreach (XmlNode node in root.SelectNodes("clockrecords/clockrecord"))
                clockRecords.Add(new ClockRecord(node, cache));
            DrawerList drawers = new DrawerList();
            foreach (XmlNode node in root.SelectNodes("drawers/drawer"))
                drawers.Add(new Drawer(node, cache));

            // &= does not short-circuit, so every later insert still runs after one returns false,
            // and the file's result is false if any of the four steps failed.
            bool result = SalesMainService.InsertDayOpen(cache, businessDay, entityId);
            result &= SalesMainService.Insert(orders, entityId);
            result &= SalesMainService.Insert(clockRecords, entityId, businessDay);
            result &= SalesMainService.Insert(drawers, entityId);
            return result;
        }
    }
}
