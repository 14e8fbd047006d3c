/*
 * Manages XML data files: it lists them by mask, moves or zips them into a dated subfolder of an
 * archive path, and removes dated subfolders past a given age. CreateDateTimeDirStructure builds
 * today's folder, and every archive and compress path goes through it, with an empty string
 * meaning it failed. If compression reports failure, the source files are moved uncompressed
 * instead. DeleteArchivedXmlFiles depends on the eight-digit folder names that
 * CreateDateTimeDirStructure produces. Most failures are logged through MxLogger rather than
 * thrown.
 */
using System;
using System.Collections.Generic;
using System.IO;
using RENVATEC.Utilities;

namespace Brinofen.Services.LiveLink
{
    public class XMLFilesService
    {
        /// <summary>
        /// Returns null, not an empty array, when the path is unset or missing, so callers must
        /// check before iterating.
        /// </summary>
        public static FileInfo[] GetXmlFileList(string xmlFilePath, string xmlFileMask)
        {
            FileInfo[] fileList = null;
            if (xmlFilePath == null || xmlFilePath.Length == 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Error: Directory for XML data not set.");
            }
            else
            {
                if(!Directory.Exists(xmlFilePath))
                {
                    MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Error: Directory containing XML data doesn't exist [{0}].", xmlFilePath);
                }
                else
                {
                    // Only the file-name part of the mask is used.
                    DirectoryInfo dirInfo = new DirectoryInfo(xmlFilePath);
                    // For example, a mask of "C:\in\*.xml" searches xmlFilePath for "*.xml".
                    fileList = dirInfo.GetFiles(Path.GetFileName(xmlFileMask));
                }
            }
            return fileList;
        }

        public static string CreateDateTimeDirStructure(string filePath)
        {
            string newDirPath = "";

            try
            {
                // The folder name is the local date as year, month, day (eight digits), taken at
                // call time, so calls on either side of midnight land in different folders.
                newDirPath = Path.Combine(filePath, DateTime.Now.ToString("yyyyMMdd"));
                
                if (!Directory.Exists(newDirPath))
                {
                    Directory.CreateDirectory(newDirPath);
                }
            }
            catch (Exception e)
            {
                // An empty string tells callers that no folder is available; they test Length > 0.
                newDirPath = "";
                MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Exception: [CreateDateTimeDirStructure] - {0}", e);
            }

            return newDirPath;
        }


        public static bool DeleteArchivedXmlFiles(string archivePath, int daysBeforeObsolete)
        {
            if (archivePath == null || archivePath.Length == 0 || !Directory.Exists(archivePath))
            {
                return false;
            }

            // A zero or negative age would put the cutoff at or after now, so such calls delete
            // nothing and return false.
            if (daysBeforeObsolete <= 0)
            {
                return false;
            }

            // With 7 days at 10:00, the cutoff is 10:00 seven days back, and a folder dated that
            // day parses as 00:00, which is earlier. So folders dated seven or more days back are
            // deleted.
            DateTime archiveDeleteDate = DateTime.Now.AddDays(-daysBeforeObsolete);

            DirectoryInfo dirInfo = new DirectoryInfo(archivePath);
            DirectoryInfo[] directoryList = dirInfo.GetDirectories();
            foreach (DirectoryInfo directory in directoryList)
            {
                try
                {
                    // Names containing any non-digit are skipped; all-digit names that are not
                    // valid dates make ParseExact throw, which is logged, and the loop moves on.
                    if (!UtilityService.IsNumericString(directory.Name))
                    {
                        continue;
                    }

                    DateTime dirDate = DateTime.ParseExact(directory.Name, "yyyyMMdd", null);

                    if (dirDate < archiveDeleteDate)
                    {
                        // The recursive delete removes the folder together with everything in it.
                        directory.Delete(true);
                    }
                }
                catch (Exception e)
                {
                    MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Exception: Deleting old archive directory:[{0}]. Exception: {1}", directory.FullName, e);
                }
            }

            // Returns true once the directory exists and the age is valid, even if some folders
            // failed to delete.
            return true;
        }

        public static bool ArchiveXmlFile(FileInfo xmlFile, string archivePath)
        {
            // The file keeps its original name inside the dated folder.
            return ArchiveXmlFile(xmlFile, archivePath, xmlFile.Name);
        }

        public static bool ArchiveXmlFile(FileInfo xmlFile, string archivePath, string archiveFileName)
        {
            // retValue is never changed in this overload, so the result is true in every path and
            // failures only appear in the log.
            bool retValue = true;

            // With an empty or null archive path, nothing is moved and the file stays where it is.
            if (archivePath != null && archivePath.Length > 0)
            {
                try
                {
                    string newDir = CreateDateTimeDirStructure(archivePath);
                    if (newDir.Length > 0)
                    {
                        // File.Move throws if the target already exists; the catch below logs it.
                        File.Move(xmlFile.FullName, Path.Combine(newDir, archiveFileName));
                    }
                    else
                    {
                        MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Error: [ArchiveXmlFile] - Failed to archive file:[{0}]", xmlFile.FullName);
                    }
                }
                catch (Exception e)
                {
                    MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Exception: [ArchiveXmlFile] - {0}", e);
                }
            }

            return retValue;
        }

        public static bool ArchiveXmlFile(FileInfo xmlFile, string archivePath, bool compress)
        {
            if (compress)
                return CompressArchiveXmlFile(xmlFile, archivePath, null);
            else
                return ArchiveXmlFile(xmlFile, archivePath);
        }

        public static bool ArchiveXmlFile(FileInfo xmlFile, string archivePath, bool compress, string compressFileName)
        {
            // When not compressing, a non-empty name renames the moved file.
            if (compress)
                return CompressArchiveXmlFile(xmlFile, archivePath, compressFileName);
            else if (String.IsNullOrEmpty(compressFileName))
                return ArchiveXmlFile(xmlFile, archivePath);
            else
                return ArchiveXmlFile(xmlFile, archivePath, compressFileName);
        }

        public static bool ArchiveXmlFile(FileInfo[] fileList, string archivePath)
        {
            bool retValue = true;

            foreach (FileInfo xmlFile in fileList)
            {
                // Each result overwrites the last, so only the final file's result is returned; an
                // empty array returns true.
                retValue = ArchiveXmlFile(xmlFile, archivePath);
            }

            return retValue;
        }

        public static bool ArchiveXmlFile(FileInfo[] fileList, string archivePath, bool compress, string compressFileName)
        {
            if (compress)
                return CompressArchiveXmlFile(fileList, archivePath, compressFileName);
            else
                return ArchiveXmlFile(fileList, archivePath);
        }
        
        public static bool CompressArchiveXmlFile(FileInfo xmlFile, string archivePath, string compressFileName)
        {
            bool retValue = true;

            if (archivePath != null && archivePath.Length > 0)
            {
                try
                {
                    string newDir = CreateDateTimeDirStructure(archivePath);
                    if (newDir.Length > 0)
                    {
                        var filePath = Path.Combine(newDir, xmlFile.Name);
                        // With no name given, "a.xml" becomes "a.zip" in the dated folder; a given
                        // "batch.tmp" becomes "batch.zip".
                        compressFileName = ConvertFileNameToZip(String.IsNullOrEmpty(compressFileName) ? filePath : compressFileName);
                        var fileList = new Dictionary<string, string> { { xmlFile.FullName, null } };
                        retValue = mod_RENVATEC_Compression.CompressFiles(fileList, newDir, compressFileName, true, true, true, true);
                        // Only a written archive replaces the source; otherwise it is archived as it is.
                        if (retValue)
                            File.Delete(xmlFile.FullName);
                        else
                            ArchiveXmlFile(xmlFile, archivePath);
                    }
                    else
                    {
                        MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Error: [ArchiveXmlFile] - Failed to archive file:[{0}]", xmlFile.FullName);
                    }
                }
                catch (Exception e)
                {
                    MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Exception: [ArchiveXmlFile] - {0}", e);
                }
            }

            return retValue;
        }

        private static string ConvertFileNameToZip(string fileName)
        {
            var index = fileName.LastIndexOf(".", StringComparison.Ordinal);
            // Only the last dot counts, so "x.tar.xml" becomes "x.tar.zip", and a name without a
            // dot just gets ".zip" appended.
            return (index < 0 ? fileName : fileName.Substring(0, index)) + ".zip";
        }

        public static bool CompressArchiveXmlFile(FileInfo[] fileList, string archivePath, string compressFileName)
        {
            bool retValue = true;
            var dictionary = new Dictionary<string, string>();

            // Unlike the single-file version, archivePath is passed on without a null or empty
            // check.
            var newDir = CreateDateTimeDirStructure(archivePath);
            if (newDir.Length > 0)
            {
                foreach (FileInfo xmlFile in fileList)
                {
                    // A file listed twice makes Add throw, and nothing here catches it.
                    dictionary.Add(xmlFile.FullName, null);
                }
                // compressFileName is passed as given; this overload does not convert it to a .zip
                // name.
                retValue = mod_RENVATEC_Compression.CompressFiles(dictionary, newDir, compressFileName, true, true, true, true);
                // Only a written archive replaces the sources; otherwise they are archived as they are.
                if (retValue)
                    foreach (FileInfo xmlFile in fileList)
                    {
                        File.Delete(xmlFile.FullName);
                    }
                else
                    ArchiveXmlFile(fileList, archivePath);
            }
            else
            {
                MxLogger.LogError(MxLogger.LogCategory.SCHED_XML_GEN, "Error: [ArchiveXmlFile] - Failed to archive files.");
            }

            return retValue;
        }
    }
}
