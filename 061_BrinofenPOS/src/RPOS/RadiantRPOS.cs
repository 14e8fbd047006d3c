/*
 * Polls a configured folder, and optionally its direct subfolders, for Radiant export files. It
 * routes each kind, picked by its own file mask, to the matching parser class, then moves the file
 * into an Archive or Error subfolder by the parser's result. One private ProcessData pass per
 * folder sets _rposFilePath, which every step then reads. The pass unpacks zips, archives SUM and
 * receipt files unparsed and runs the SOD pass, then chains the remaining steps with short-circuit
 * &&. A step returns false only when it hits the per-pass file limit, which stops the later steps,
 * skips old-file cleanup and ends the subfolder walk.
 */
using System;
using System.IO;
using System.Threading;
using System.Collections.Generic;
using System.Xml;
using RENVATEC.Utilities;
using Brinofen.POS.Common;
using Brinofen.POS.Interface;
using Brinofen.Services.LiveLink;
namespace Brinofen.POS.RPOS
{
    public class RadiantRPOS:IPosData
    {
        /// <summary>
        /// This is the folder the current pass works on. Each ProcessData(string) call overwrites
        /// it with a full path, so the step methods must only run inside such a call.
        /// </summary>
        private string _rposFilePath = RPOSConfiguration.RPOSFilePath;

        /// <summary>
        /// Process XMl files in the configured folder and,
        /// when enabled, in its subfolders.
        /// </summary>
        public void ProcessData()
        {
            ProcessData(RPOSConfiguration.RPOSFilePath);
            // The root pass result is ignored here, so subfolders are still walked even when the
            // root folder stopped at a file limit.
            if (RPOSConfiguration.RPOSProcessFilesInSubfolder)
            {
                // Process files in subfolders of root path
                String root = Path.GetDirectoryName(RPOSConfiguration.RPOSFilePath);
                // GetDirectoryName strips whatever follows the last separator, so when the
                // configured path ends with a separator, root is that folder itself.
                // GetDirectories lists only direct children, so one level of subfolders is
                // visited.
                DirectoryInfo rootfolder = new DirectoryInfo(root);
                foreach (var folder in rootfolder.GetDirectories())
                {
                    // A trailing separator is appended to match the configured path form. The
                    // first subfolder that hits a file limit ends the walk, leaving later
                    // subfolders for the next poll.
                    if (!ProcessData(folder.FullName + "\\"))
                        break;
                }
            }
        }

        /// <summary>
        /// Process Data from one specific folder
        /// </summary>
        /// <param name="filePath"></param>
        private bool ProcessData(string filePath)
        {
            // The path is made absolute so that the Archive and Error folders built from it with
            // Path.Combine sit inside this folder.
            _rposFilePath = Path.GetFullPath(filePath);

            // Unpacking runs before any mask lookup, so files extracted from a zip can be picked
            // up by the steps below in the same pass.
            DecomprassFiles();

            // Summary and receipt files are not parsed; both of these steps only move matching
            // files to Archive.
            ProcessSUMToEI();
            ProcessReceiptToThirdPartyToEI();
            // The SOD pass reads each SOD/EOD file but leaves it in place, so the EOD pass at the
            // end of the chain reads the same files again and only then moves them.
            ProcessEODToEI(true);

            // Order matters: once ProcessTranToEI or ProcessSumToThirdPartyExportXMLFiles returns
            // false for exceeding RPOSNumberOfFilePerProcess, every step after it in the chain is
            // skipped until a later poll. For example, with a limit of 10 and 12 transaction
            // files, 10 are handled, the chain stops here and 2 wait.
            if (ProcessTranToEI() 
                    && ProcessSOSToEI()
                    && ProcessSOSToThirdParty()
                    && ProcessSumToThirdPartyExportXMLFiles()
                    && ProcessEODToEI(false))
            {
                // Clean out and remove old archieve files according to 
                // Archive and Error days before obsoleted configurations.
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSArchiveDaysBeforeObsolete);
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(_rposFilePath, "Error"), RPOSConfiguration.RPOSErrorDaysBeforeObsolete);
                // True lets the subfolder walk in ProcessData() continue to the next folder.
                return true;
            }
            return false;
        }

        /// <summary>
        /// Extract zipped source files and move the zip files
        /// to Archive directory.
        /// </summary>
        private void DecomprassFiles()
        {
            // When decompression is off, zip files are left in the folder untouched.
            if (RPOSConfiguration.RPOSDecompressSourceFile)
            {
                FileInfo[] fileList = Brinofen.Services.LiveLink.XMLFilesService.GetXmlFileList(_rposFilePath, "*.zip");

                foreach (FileInfo file in fileList)
                {
                    string errMsg = null;
                    // Contents are extracted into the zip's own folder before the zip itself moves
                    // to Archive.
                    RENVATEC.Utilities.mod_RENVATEC_Compression.ExtractZip(file.FullName, file.DirectoryName, ref errMsg, "*.*", "");
                    Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(file, Path.Combine(_rposFilePath, "Archive"));
                }
            }
        }

        /// <summary>
        /// 
        /// Process TranExport
        /// get all files in directory starting with RadiantTranExport.
        /// 
        /// for every file, parse it according to the mapping
        /// 
        /// update file status.
        /// move file to Archive directory when error ocurse or 
        /// when import is successfully finished
        /// </summary>
        private bool ProcessTranToEI()
        {
            FileInfo[] fileList = Brinofen.Services.LiveLink.XMLFilesService.GetXmlFileList(_rposFilePath, RPOSConfiguration.RPOSTranToEIFileMask);

            if (fileList == null || fileList.Length == 0)
            {
                return true;
            }

            int processCount = fileList.Length;
            bool result = true;
            // This caps the files handled per pass; returning false signals that files remain and
            // halts the rest of the chain in ProcessData.
            if (processCount > RPOSConfiguration.RPOSNumberOfFilePerProcess)
            {
                processCount = RPOSConfiguration.RPOSNumberOfFilePerProcess;
                result = false;
            }
            
            // Files are taken in the order GetXmlFileList returns them, and any past the cap stay
            // in the folder for a later poll.
            for (int index = 0; index < processCount; index++)
            {
                TranToEIXML tran = new TranToEIXML(fileList[index].FullName);

                // The parser's result alone picks the destination: true archives the file,
                // compressed when RPOSCompressArchiveFile is set, and false moves it to Error.
                // Either way each handled file leaves the folder.
                if (tran.ProcessExport())
                {
                    Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile);
                }
                else
                {
                    Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Error"));
                }

                // This pauses after every file, so a pass of n files takes at least n times
                // RPOSFileProcessDelay.
                Thread.Sleep(RPOSConfiguration.RPOSFileProcessDelay);
            }
            return result;
        }

  
        /// <summary>
        /// 
        /// Process SOD/EODExport
        /// get all files in directory starting with RadiantSODEODExport.
        /// 
        /// for every file, parse it according to the mapping
        /// 
        /// update file status.
        /// move file to Archive directory when error ocurse or 
        /// when import is successfully finished
        /// </summary>
        private bool ProcessEODToEI(bool sod)
        {
            FileInfo[] fileList =  Brinofen.Services.LiveLink.XMLFilesService.GetXmlFileList(_rposFilePath, RPOSConfiguration.RPOSEODToEIFileMask);

            if (fileList == null || fileList.Length == 0)
            {
                return true;
            }
            // There is no per-pass cap here, and this step always returns true, so it never stops
            // the chain.
            for (int index = 0; index < fileList.Length; index++)
            {
                EODToEIXML eod = new EODToEIXML(fileList[index].FullName);
                // In the SOD pass the file is only read; the result is ignored and the file stays
                // for the EOD pass.
                if (sod)
                {
                    eod.ProcessSOD();
                }
                else
                {
                    // In the EOD pass a failure on any EOD row sends the whole file to Error,
                    // including rows that succeeded; outcomes from the SOD pass play no part.
                    if (eod.ProcessEOD())
                    {
                        Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile);
                    }
                    else
                    {
                        Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Error"));
                    }
                }
                Thread.Sleep(RPOSConfiguration.RPOSFileProcessDelay);
            }
            return true;
        }

        /// <summary>
        /// 
        /// Process SOSToEIExport
        /// get all files in directory matching the SOSToEI file mask.
        /// 
        /// for every file, parse it according to the mapping
        /// 
        /// update file status.
        /// move file to Archive directory when error ocurse or 
        /// when import is successfully finished
        /// </summary>
        private bool ProcessSOSToEI()
        {
            FileInfo[] fileList = Brinofen.Services.LiveLink.XMLFilesService.GetXmlFileList(_rposFilePath, RPOSConfiguration.RPOSSOSToEIFileMask);

            if (fileList == null || fileList.Length == 0)
            {
                return true;
            }

            // This follows the EOD pass pattern without a cap: the result of ProcessSOS picks
            // Archive or Error for each file.
            for (int index = 0; index < fileList.Length; index++)
            {
                SOSToEIXML sosToEI = new SOSToEIXML(fileList[index].FullName);

                if (sosToEI.ProcessSOS())
                {
                    Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile);
                }
                else
                {
                    Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Error"));
                }
            }
            // The delay runs once after the whole batch rather than once per file.
            Thread.Sleep(RPOSConfiguration.RPOSFileProcessDelay);
            return true;
        }

        /// <summary>
        /// 
        /// Process SOSToThirdPartyExport
        /// get all files in directory matching the SOSToThirdParty file mask.
        /// 
        /// for every file, parse it according to the mapping
        /// 
        /// update file status.
        /// move file to Archive directory when error ocurse or 
        /// when import is successfully finished
        /// </summary>
        private bool ProcessSOSToThirdParty()
        {
            FileInfo[] fileList = Brinofen.Services.LiveLink.XMLFilesService.GetXmlFileList(_rposFilePath, RPOSConfiguration.RPOSSOSToThirdPartyFileMask);

            if (fileList == null || fileList.Length == 0)
            {
                return true;
            }

            for (int index = 0; index < fileList.Length; index++)
            {
                // This uses the same pattern as ProcessSOSToEI, with SOSToThirdPartyXML parsing
                // each file.
                SOSToThirdPartyXML sosToThirdParty = new SOSToThirdPartyXML(fileList[index].FullName);

                if (sosToThirdParty.ProcessSOS())
                {
                    Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile);
                }
                else
                {
                    Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Error"));
                }
            }
            Thread.Sleep(RPOSConfiguration.RPOSFileProcessDelay);

            return true;
        }

        /// <summary>
        /// Handles summary files for the third party under the same per-pass cap as transaction
        /// files. A name containing of is treated as one part of a split export: all parts are
        /// found by name, merged into one MERGED file and processed together, but only once every
        /// part exists. Other files are processed directly. Returns false when the cap was hit.
        /// </summary>
        private bool ProcessSumToThirdPartyExportXMLFiles()
        {
            FileInfo[] fileList = Brinofen.Services.LiveLink.XMLFilesService.GetXmlFileList(_rposFilePath, RPOSConfiguration.RPOSSumToThirdPartyFileMask);

            if (fileList == null || fileList.Length == 0)
            {
                return true;
            }

            int processCount = fileList.Length;
            bool result = true;
            bool processed = false;
            if (processCount > RPOSConfiguration.RPOSNumberOfFilePerProcess)
            {
                processCount = RPOSConfiguration.RPOSNumberOfFilePerProcess;
                result = false;
            }

            for (int index = 0; index < processCount; index++)
            {
                // An entry can vanish mid-loop, because handling one part of a split set moves all
                // its sibling parts; those later entries are skipped here.
                if (!File.Exists(fileList[index].FullName))
                    continue;

                // This is an ordinal substring match on the whole name, so any name containing of
                // takes this branch, not only names with a part suffix.
                if (fileList[index].Name.IndexOf("of", StringComparison.Ordinal) != -1) //splitted files for sum xml
                {
                    string fileName = fileList[index].Name;
                    // The total part count comes from the digits between the last f and the
                    // extension. For RadiantSLTransfer_1607_0749_20141218_0001of0003.xml that is
                    // 0003, giving 3.
                    int fileCount = Convert.ToInt16(fileName.Substring(fileName.LastIndexOf('f') + 1,
                        fileName.LastIndexOf('.') - fileName.LastIndexOf('f') - 1));
                    List<FileInfo> subFileList = new List<FileInfo>();
                    // Each part number from 1 to the total is tried first unpadded, then padded to
                    // four digits. The prefix runs through the last underscore and the suffix
                    // starts at the last o. For the example, part 2 is tried as ..._2of0003.xml
                    // and then as ..._0002of0003.xml, both in the folder of the first listed file.
                    for (int i = 1; i <= fileCount; i++)
                    {
                        //split file format
                        //  File name format: RadiantSLTransfer_1968_311_20150624_2to4.xml, RadiantSLTransfer_2_311_20150624_2to4.xml
                        string splittedFile = string.Format("{0}\\{1}{2}{3}", fileList[0].DirectoryName,
                            fileName.Substring(0, fileName.LastIndexOf('_') + 1), i,
                            fileName.Substring(fileName.LastIndexOf('o')));
                        if (File.Exists(splittedFile))
                        {
                            subFileList.Add(new FileInfo(splittedFile));
                        }
                        else //split file format RadiantSLTransfer_1607_0749_20141218_0001of0003.xml
                        {
                            splittedFile = string.Format("{0}\\{1}{2:D4}{3}", fileList[0].DirectoryName,
                            fileName.Substring(0, fileName.LastIndexOf('_') + 1), i,
                            fileName.Substring(fileName.LastIndexOf('o')));
                            if (File.Exists(splittedFile))
                            {
                                subFileList.Add(new FileInfo(splittedFile));
                            }
                        }
                    }

                    FileInfo[] fileInfoList = subFileList.ToArray();
                    // Only a complete set is merged. If any part is missing, nothing is moved and
                    // the parts stay for a later poll.
                    if (fileInfoList.Length == fileCount)
                    {
                        // For the example, the merged file is
                        // MERGED-RadiantSLTransfer_1607_0749_20141218.xml and the zip name handed
                        // to ArchiveXmlFile is RadiantSLTransfer_1607_0749_20141218.zip, shared by
                        // all parts.
                        string mergedFile = string.Format("{0}\\MERGED-{1}.xml", fileList[0].DirectoryName, 
                            fileName.Substring(0, fileName.LastIndexOf('_')));
                        //RadiantSLTransfer_1607_0749_20141218_0001of0003.xml
                        string zipFileName = string.Format("{0}.zip", fileName.Substring(0, fileName.LastIndexOf('_')));
                        // When the merge fails, every part goes to Error, but there is no merged
                        // file to move, because MergeSumXMLFiles saves only after reading all
                        // parts.
                        if (MergeSumXMLFiles(fileInfoList, mergedFile))
                        {
                            FileInfo mergedFileInfo = new FileInfo(mergedFile);
                            SumToThirdPartyXML sos = new SumToThirdPartyXML(mergedFile);

                            // On success the parts and the merged file are archived under the
                            // shared zip name, and processed records that at least one split set
                            // got through. On failure each file goes to Error on its own.
                            if (sos.ProcessExport())
                            {
                                Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileInfoList, Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile, zipFileName);
                                Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(mergedFileInfo, Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile, zipFileName);
                                processed = true;
                            }
                            else
                            {
                                foreach (FileInfo file in fileInfoList)
                                {
                                    Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(file, Path.Combine(_rposFilePath, "Error"));
                                }
                                Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(mergedFileInfo, Path.Combine(_rposFilePath, "Error"));
                            }
                        }
                        else
                        {
                            foreach (FileInfo file in fileInfoList)
                            {
                                Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(file, Path.Combine(_rposFilePath, "Error"));
                            }
                        }
                        // The delay runs once per merged set, not once per part.
                        Thread.Sleep(RPOSConfiguration.RPOSFileProcessDelay);
                    }
                }
                else
                {
                    // Files that are not split follow the same Archive-or-Error rule as the other
                    // steps and do not set processed.
                    SumToThirdPartyXML sos = new SumToThirdPartyXML(fileList[index].FullName);

                    if (sos.ProcessExport())
                    {
                        Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile);
                    }
                    else
                    {
                        Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Error"));
                    }
                    Thread.Sleep(RPOSConfiguration.RPOSFileProcessDelay);
                }
            }   

            // The limit error is logged only when the cap was hit and no split set completed in
            // this pass. A pass that gets a split set through logs nothing even if files remain.
            if (!processed && !result)
            {
                POSHelper.OnError( StoreInfoService.GetEntityId(), "SumToThirdParty Process Error",
                        string.Format("LiteSum Process Error. Number of files that could not be processed is greater than the limit of RadiantNumberOfLiteSumFilePerProcess."),
                        string.Empty);
            }

            return result;
        }

        /// <summary>
        /// Builds one RadiantDocument from all parts in order and saves it to mergedFileName. Only
        /// the sections listed below are copied, so any other section of the parts is dropped. Any
        /// exception, including a first part without CreationTimestamp, is logged and yields false.
        /// </summary>
        private bool MergeSumXMLFiles(FileInfo[] fileList, string mergedFileName)
        {
            bool ret = true;
            try
            {
                XmlNode importedSalesByItemTran = null;
                XmlDocument finalDataDoc = new XmlDocument();//this document will contain all node collected from diffrent xmk
                XmlNode rootNode = finalDataDoc.CreateElement("RadiantDocument");
                finalDataDoc.AppendChild(rootNode);
                XmlNode importedNode;
                finalDataDoc.SelectSingleNode("/RadiantDocument");
                XmlDocument readingDoc= new XmlDocument();
                // This stops the reader from resolving external resources referenced by the part
                // files.
                readingDoc.XmlResolver = null;

                foreach (var file in fileList)
                {
                    // One reader document is reused, and Load replaces its contents for each part.
                    // ImportNode below copies nodes into the merged document so they survive the
                    // next Load.
                    readingDoc.Load(file.FullName);
                    // Only the first part sets the timestamp; later parts find it already present.
                    if (finalDataDoc.SelectSingleNode("/RadiantDocument").Attributes["CreationTimestamp"] == null)
                    {
                        XmlAttribute attribute = rootNode.OwnerDocument.CreateAttribute("CreationTimestamp");
                        attribute.Value = readingDoc.SelectSingleNode("/RadiantDocument").Attributes["CreationTimestamp"].Value;
                        finalDataDoc.SelectSingleNode("/RadiantDocument").Attributes.Append(attribute);
                    }

                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/SalesByItemTran"))
                    {
                        importedSalesByItemTran = finalDataDoc.ImportNode(node, true);
                        // Gift certificate, SVC reload and stored value card rows bypass the
                        // duplicate check and are kept from every part, even when they share an
                        // id.
                        if (importedSalesByItemTran["SalesItemType"] != null)
                        {
                            if (importedSalesByItemTran["SalesItemType"].InnerText == "Gift Certificate"
                                || importedSalesByItemTran["SalesItemType"].InnerText == "SVC Reload"
                                || importedSalesByItemTran["SalesItemType"].InnerText == "Stored Value Card")
                            {
                                finalDataDoc.DocumentElement.AppendChild(importedSalesByItemTran);
                                continue;
                            }
                        }

                        // Other rows are kept only if they carry a SalesItemId not yet in the
                        // merged document, so across parts the first row wins. For example, id 42
                        // in parts 1 and 3 keeps only part 1's row, and rows without an id are
                        // dropped.
                        if (importedSalesByItemTran["SalesItemId"] != null
                            && finalDataDoc.DocumentElement.SelectNodes(string.Format("/RadiantDocument/SalesByItemTran[SalesItemId = '{0}']",
                            importedSalesByItemTran["SalesItemId"].InnerText)).Count == 0)
                        {
                            finalDataDoc.DocumentElement.AppendChild(importedSalesByItemTran);
                        }
                    }

                    // This and the following sections are copied whole from every part with no
                    // duplicate check, so rows repeated across parts appear more than once in the
                    // merged file.
                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/CouponByEmployeeShift"))
                    {
                        importedNode = finalDataDoc.ImportNode(node, true);
                        finalDataDoc.DocumentElement.AppendChild(importedNode);
                    }

                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/DiscountByEmployeeShift"))
                    {
                        importedNode = finalDataDoc.ImportNode(node, true);
                        finalDataDoc.DocumentElement.AppendChild(importedNode);
                    }

                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/MoniesByMopEmployeeShift"))
                    {
                        importedNode = finalDataDoc.ImportNode(node, true);
                        finalDataDoc.DocumentElement.AppendChild(importedNode);
                    }

                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/DrawerEventByMopEmployeeShift"))
                    {
                        importedNode = finalDataDoc.ImportNode(node, true);
                        finalDataDoc.DocumentElement.AppendChild(importedNode);
                    }

                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/OperStatsByEmployeeShift"))
                    {
                        importedNode = finalDataDoc.ImportNode(node, true);
                        finalDataDoc.DocumentElement.AppendChild(importedNode);
                    }

                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/TaxByEmployeeShift"))
                    {
                        importedNode = finalDataDoc.ImportNode(node, true);
                        finalDataDoc.DocumentElement.AppendChild(importedNode);
                    }

                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/ActiveOperator"))
                    {
                        importedNode = finalDataDoc.ImportNode(node, true);
                        finalDataDoc.DocumentElement.AppendChild(importedNode);
                    }

                    foreach (XmlNode node in readingDoc.SelectNodes("/RadiantDocument/LaborPunch"))
                    {
                        importedNode = finalDataDoc.ImportNode(node, true);
                        finalDataDoc.DocumentElement.AppendChild(importedNode);
                    }
                }
                // Saving happens only after every part is read, so a failure midway writes no
                // merged file.
                finalDataDoc.Save(mergedFileName);
            }
            catch (Exception ex)
            {
                // The error is logged against the current entity, and the false result sends every
                // part to Error.
                POSHelper.OnError(StoreInfoService.GetEntityId(), "LiteSum Files Merge Error",
                        string.Format("Failed to merge LiteSum export XML Files [{0}]. Exception: {1}", mergedFileName, ex.ToString()),
                        "Failed to merge LiteSum export xml files to {0}. Exception: {1}",
                        new object[] { mergedFileName, ex.ToString() });
                ret = false;
            }

            return ret;
        }

        /// <summary>
        /// Files matching RPOSSumToEIFileMask are not parsed: each is moved straight to Archive,
        /// with one delay after the batch, and the step always returns true.
        /// </summary>
        private bool ProcessSUMToEI()
        {
            FileInfo[] fileList = Brinofen.Services.LiveLink.XMLFilesService.GetXmlFileList(_rposFilePath, RPOSConfiguration.RPOSSumToEIFileMask);

            if (fileList == null || fileList.Length == 0)
            {
                return true;
            }

            for (int index = 0; index < fileList.Length; index++)
            {
                Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile);
            }
            Thread.Sleep( RPOSConfiguration.RPOSFileProcessDelay);
            return true;
        }

        /// <summary>
        /// Receipt files are handled the same way: they are archived unparsed with one delay, and
        /// the step always returns true.
        /// </summary>
        private bool ProcessReceiptToThirdPartyToEI()
        {
            FileInfo[] fileList = Brinofen.Services.LiveLink.XMLFilesService.GetXmlFileList(_rposFilePath, RPOSConfiguration.RPOSReceiptToThirdPartyFileMask);
            if (fileList == null || fileList.Length == 0)
            {
                return true;
            }

            for (int index = 0; index < fileList.Length; index++)
            {
                Brinofen.Services.LiveLink.XMLFilesService.ArchiveXmlFile(fileList[index], Path.Combine(_rposFilePath, "Archive"), RPOSConfiguration.RPOSCompressArchiveFile);
            }
            Thread.Sleep(RPOSConfiguration.RPOSFileProcessDelay);

            return true;
        }
    }
}
