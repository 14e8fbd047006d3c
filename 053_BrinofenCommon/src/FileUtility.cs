using System;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using Ionic.Zip;
using RENVATEC.Utilities;
using Brinofen.Common.Exceptions;
using MxException = Brinofen.Common.Exceptions.MxException;

namespace Brinofen.Common
{
    public static class FileUtility
    {
        #region Constants

        private const int DefaultMilliSecondsToWait = 100;
        private const int DefaultMaximumAttempts = 3;
        private const int MaximumMillisecondsToWait = 2000;
        private const int MaximumAttempts = 10;

        #endregion

        /// <summary>
        /// Fix the name of the file to save with removal of invalid characters.
        /// </summary>
        /// <param name="fileName">File Name to Fix</param>
        public static string FixFileName(string fileName)
        {
            return _invalidChars.Replace(fileName, " ");
        }

        /// <summary>
        /// Insure the path ends with a trailing slash.
        /// </summary>
        /// <param name="path">Path to check for trailing slash.</param>
        public static string InsureTrainlingSlashForPath(string path)
        {
            // Add dummy filename for .NET 4.0.
            // Reason: .NET 4.0 handles paths differently than previous versions of .NET
            return Path.GetDirectoryName(Path.Combine(path, "dummyFileName.txt"));
        }

        /// <summary>
        /// Get the list of files by filemask.
        /// </summary>
        /// <param name="filePath">Folder/Directory to get files from</param>
        /// <param name="fileMask">FileMask of files to get.</param>
        /// <returns></returns>
        public static FileInfo[] GetFileList(string filePath, string fileMask)
        {
            FileInfo[] fList = null;
            if (string.IsNullOrEmpty(filePath))
            {
                throw new MxFileUtilityException("Error: Directory for data not set.", filePath);
            }

            if (!Directory.Exists(filePath))
            {
                throw new MxFileUtilityException("Error: Directory containing data doesn't exist.", filePath);
            }
            
            filePath = InsureTrainlingSlashForPath(filePath);
            
            var dInfo = new DirectoryInfo(filePath);
            fList = dInfo.GetFiles(Path.GetFileName(fileMask));

            return fList;
        }

        /// <summary>
        /// Deletes Archives older then daysBeforeObsolete.
        /// </summary>
        /// <param name="archivePath">Path of the Archive to delete</param>
        /// <param name="daysBeforeObsolete">Days Before Obsolete</param>
        /// <returns>Returns true on successful</returns>
        public static bool DeleteArchivedFiles(string archivePath, int daysBeforeObsolete)
        {
            if (string.IsNullOrEmpty(archivePath) || !Directory.Exists(archivePath))
            {
                return false;
            }
            if (daysBeforeObsolete <= 0)
            {
                return false;
            }
            DateTime minDate = DateTime.Now.AddDays(-daysBeforeObsolete);

            string dPath = Path.GetDirectoryName(archivePath + @"\");
            var dInfo = new DirectoryInfo(dPath);
            DirectoryInfo[] dList = dInfo.GetDirectories();

            foreach (DirectoryInfo d in dList)
            {
                try
                {
                    if (IsNumericString(d.Name))
                    {
                        var archiveDate = DateTime.ParseExact(d.Name, "yyyyMMdd", null);
                        if (archiveDate < minDate)
                        {
                            d.Delete(true);
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new MxFileUtilityException(
                        string.Format("Exception: Deleting old archive directory:[{0}]. Exception: {1}", d.FullName, ex.ToString()), d.FullName);
                }
            }
            return true;
        }


        /// <summary>
        /// ArchiveFile
        /// </summary>
        /// <param name="file">File To Archive</param>
        /// <param name="archivePath">Path to Archive file(s) to.</param>
        /// <returns></returns>
        public static bool ArchiveFile(FileInfo file, string archivePath)
        {
            if (!string.IsNullOrEmpty(archivePath))
            {
                try
                {
                    string archiveFile = CreateDateTimeDirStructure(archivePath);
                    if (archiveFile.Length > 0)
                    {
                        File.Move(file.FullName, Path.Combine(archiveFile, Path.GetFileNameWithoutExtension(file.Name) + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + file.Extension));
                    }
                    else
                    {
                        throw new MxFileUtilityException(
                            "Error: [ArchiveFile] - Failed to archive", file.FullName);
                    }
                }
                catch (Exception ex)
                {
                    throw new MxFileUtilityException(
                        string.Format("Exception: [ArchiveFile] - {0}", ex), file.FullName);
                }
            }

            return true;
        }

        /// <summary>
        /// ArchiveFile
        /// </summary>
        /// <param name="fileList">File[s] To Archive</param>
        /// <param name="archivePath">Path to Archive file(s) to.</param>
        /// <returns></returns>
        public static bool ArchiveFile(FileInfo[] fileList, string archivePath)
        {
            bool flag = true;

            foreach (FileInfo fileInfo in fileList)
            {
                flag = ArchiveFile(fileInfo, archivePath);
            }

            return flag;
        }

        /// <summary>
        /// ArchiveFile
        /// </summary>
        /// <param name="file">File To Archive</param>
        /// <param name="archivePath">Path to Archive file(s) to.</param>
        /// <param name="compress">True if File(s) should be compressed</param>
        /// <returns></returns>
        public static bool ArchiveFile(FileInfo file, string archivePath, bool compress)
        {
            return compress ? 
                CompressArchiveFile(file, archivePath, null) : 
                ArchiveFile(file, archivePath);
        }

        /// <summary>
        /// ArchiveFile
        /// </summary>
        /// <param name="file">File To Archive</param>
        /// <param name="archivePath">Path to Archive file(s) to.</param>
        /// <param name="compress">True if File(s) should be compressed</param>
        /// <param name="compressFileName">File name of compressed file.</param>
        /// <returns></returns>
        public static bool ArchiveFile(FileInfo file, string archivePath, bool compress, string compressFileName)
        {
            return compress ?
                CompressArchiveFile(file, archivePath, compressFileName) :
                ArchiveFile(file, archivePath);
        }

        
        /// <summary>
        /// ArchiveFile
        /// </summary>
        /// <param name="fileList">Files To Archive</param>
        /// <param name="archivePath">Path to Archive file(s) to.</param>
        /// <param name="compress">True if File(s) should be compressed</param>
        /// <param name="compressFileName">File name of compressed file.</param>
        /// <returns></returns>
        public static bool ArchiveFile(FileInfo[] fileList, string archivePath, bool compress, string compressFileName)
        {
            return compress ?
                CompressArchiveFile(fileList, archivePath, compressFileName) :
                ArchiveFile(fileList, archivePath);
        }


        /// <summary>
        /// Compress and Archive File[s]. 
        /// </summary>
        /// <returns></returns>
        public static bool CompressArchiveFile(FileInfo file, string archivePath, string compressFileName)
        {
            if (!string.IsNullOrEmpty(archivePath))
            {
                try
                {
                    string archiveFile = CreateDateTimeDirStructure(archivePath);
                    if (!string.IsNullOrEmpty(archiveFile))
                    {
                        string compresssArchiveFile = Path.Combine(archiveFile, file.Name);

                        if (string.IsNullOrEmpty(compressFileName))
                        {
                            compressFileName = Path.ChangeExtension(compresssArchiveFile, "Zip");
                        }

                        using (var zip = new ZipFile())
                        {
                            zip.AddFile(file.FullName, "");
                            zip.Save(Path.Combine(archiveFile, compressFileName));
                        }
                        
                        File.Delete(file.FullName);
                    }
                    else
                    {
                        throw new MxFileUtilityException(
                            "Error: [ArchiveFile] - Failed to archive", file.FullName);
                    }
                }
                catch (Exception ex)
                {
                    throw new MxFileUtilityException(
                        string.Format("Exception: [ArchiveFile] - {0}", ex), file.FullName);
                }
            }

            return true;
        }

        /// <summary>
        /// Compress and Archive a list of files into a single compressed file.
        /// </summary>
        /// <returns></returns>
        public static bool CompressArchiveFile(FileInfo[] fileList, string archivePath, string compressFileName)
        {
            string archiveFile = CreateDateTimeDirStructure(archivePath);
            if (!string.IsNullOrEmpty(archiveFile))
            {
                using (var zip = new ZipFile())
                {
                    foreach (FileInfo fileInfo in fileList)
                    {
                        zip.AddFile(fileInfo.FullName, "");
                    }

                    zip.Save(Path.Combine(archiveFile, compressFileName));
                }
                
                foreach (FileInfo file in fileList)
                {
                    File.Delete(file.FullName);
                }
            }
            else
            {
                throw new MxFileUtilityException(
                    "Error: [ArchiveFile] - Failed to archive files", compressFileName);
            }
            return true;
        }

        /// <summary>
        /// Creates a Date Directory Structure to house archived files. The Directory Path is returned as string. 
        /// </summary>
        /// <param name="filePath">File Path to Add File to</param>
        /// <returns>Returns The Directory Path</returns>
        private static string CreateDateTimeDirStructure(string filePath)
        {
            string archiveFile = null;

            try
            {
                //Add Date Directory Structure
                archiveFile = Path.Combine(filePath, DateTime.Now.ToString("yyyyMMdd"));

                if (!Directory.Exists(archiveFile))
                {
                    Directory.CreateDirectory(archiveFile);
                }
            }
            catch (Exception ex)
            {
                throw new MxFileUtilityException(
                        string.Format("Exception: [ArchiveFile] - {0}", ex), filePath);
            }

            return archiveFile;
        }

        /// <summary>
        /// Checks if a string value is Integer string
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        private static bool IsNumericString(string strText)
        {
            var regEx = new Regex("[^0-9]");
            return (!regEx.IsMatch(strText) && strText != "");
        }


        /// <summary>
        /// Resolves BOTH date and environment parameters in a file name (from App.config placeholders).
        /// </summary>
        /// <param name="fileName">The filename to resolve</param>
        /// <returns>The resolved filename</returns>
        public static string ResolveFileNameTimeStamp(string fileName)
        {
            DateTime date = DateTime.Now;
            fileName = Regex.Replace(fileName, "<yyyy>", date.Year.ToString(), RegexOptions.IgnoreCase);
            fileName = Regex.Replace(fileName, "<mm>", date.Month.ToString().PadLeft(2, '0'), RegexOptions.IgnoreCase);
            fileName = Regex.Replace(fileName, "<dd>", date.Day.ToString().PadLeft(2, '0'), RegexOptions.IgnoreCase);
            fileName = Regex.Replace(fileName, "<hh>", date.Hour.ToString().PadLeft(2, '0'), RegexOptions.IgnoreCase);
            fileName = Regex.Replace(fileName, "<min>", date.Minute.ToString().PadLeft(2, '0'), RegexOptions.IgnoreCase);
            fileName = Regex.Replace(fileName, "<ss>", date.Second.ToString().PadLeft(2, '0'), RegexOptions.IgnoreCase);

            if (fileName.Contains("<") | fileName.Contains(">"))
            {
                throw new MxException(String.Format("Filename could not be resolved: {0}", fileName));    
            }

            fileName = General.EliminateInvalidCharForFileName(fileName, "_");

            return fileName;
        }

        /// <summary>
        /// Method to verify that you can open a file.  Usefule to wait for long file transfers.
        /// </summary>
        /// <param name="filepath">fully qualified file name (file and directory listing).</param>
        /// <param name="millisecondsToWait">milliseconds to wait between file lock attempts</param>
        /// <param name="maximumAttempts">Maximum number of attempts.</param>
        /// <param name="fileAccessType">Open for reading, writing or both.  See System.IO.FileAccess Enumeration.</param>
        /// <returns></returns>
        public static bool CanOpenFile(string filepath, int millisecondsToWait, int maximumAttempts,
                                       FileAccess fileAccessType)
        {
            bool returnValue = false;
            int attemptNumber = 0;
            FileStream fs = null;

            if (filepath == null || filepath.Length == 0)
            {
                return false;
            }
            string filename = filepath.Substring(filepath.LastIndexOf(@"\") + 1);
            string directory = filepath.Substring(0, filepath.LastIndexOf(@"\"));

            if (filename.IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
            {
                throw new MxFileUtilityException(string.Format("Exception: Filename contains illegal characters."), filepath);
            }

            if (directory.IndexOfAny(Path.GetInvalidPathChars()) != -1)
            {
                throw new MxFileUtilityException(string.Format("Exception: Directory contains illegal characters."), filepath);
            }

            if (millisecondsToWait == 0 || millisecondsToWait <= DefaultMilliSecondsToWait)
            {
                millisecondsToWait = DefaultMilliSecondsToWait;
            }

            if (maximumAttempts == 0 || maximumAttempts > MaximumAttempts)
            {
                maximumAttempts = DefaultMaximumAttempts;
            }

            do
            {
                try
                {
                    //Open the downloaded file for reading
                    fs = File.Open(filepath, FileMode.Open, fileAccessType, FileShare.None);
                    if (fs != null)
                    {
                        returnValue = true;
                        break;
                    }
                }
                catch (Exception ex)
                {
                    if (attemptNumber >= maximumAttempts)
                    {
                        throw new MxFileUtilityException(
                            string.Format("Exception: File in use. Cannot access file - {0} ", ex), filepath);
                    }
                    attemptNumber += 1;
                    Thread.Sleep(millisecondsToWait);
                }
                finally
                {
                    if (fs != null)
                    {
                        fs.Dispose();
                        fs = null;
                    }
                }
            } while (attemptNumber <= maximumAttempts);

            return returnValue;
        }

        private static Regex _invalidChars = new Regex(@"<|>|\||\*|\\|/|\?|:", RegexOptions.Compiled);

    }
}
