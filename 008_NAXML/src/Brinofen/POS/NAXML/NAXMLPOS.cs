/*
 * Runs one polling pass over the configured NAXML folder. It collects the files matching
 * NAXML*.xml and hands each to POSJournal, then moves the file into the Archive or Error subfolder
 * depending on the result. Folder paths are read from NAXMLConfiguration once, at construction.
 */
using System.IO;

using RENVATEC.Utilities;

using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.NAXML
{
    public class NAXMLPOS
    {
        private string XMLFileMask = "NAXML*.xml";

        private string XMLFilePath { get; set; }
        private string XMLFileArchivePath { get; set; }
        private string XMLFileErrorPath { get; set; }
        private FileInfo[] XMLFileList { get; set; }

        public NAXMLPOS()
        {
            XMLFilePath = NAXMLConfiguration.NAXMLFilePath;
            XMLFileArchivePath = Path.Combine(XMLFilePath, "Archive");
            XMLFileErrorPath = Path.Combine(XMLFilePath, "Error");
        }

        public void Process()
        {
            XMLFileList = XMLFilesService.GetXmlFileList(XMLFilePath, XMLFileMask);
            ProcessPOSJournalFiles();
            // A day count of 0 turns purging off. Otherwise, old files are deleted from both
            // folders after this pass has moved its files.
            if (NAXMLConfiguration.NAXMLDaysBeforeObsolete != 0)
            {
                XMLFilesService.DeleteArchivedXmlFiles(XMLFileArchivePath, NAXMLConfiguration.NAXMLDaysBeforeObsolete);
                XMLFilesService.DeleteArchivedXmlFiles(XMLFileErrorPath, NAXMLConfiguration.NAXMLDaysBeforeObsolete);
            }
        }

        private void ProcessPOSJournalFiles()
        {
            if (XMLFileList == null) return;

            for (int cnt = 0; cnt < XMLFileList.Length; cnt++)
            {
                POSJournal posJournal = new POSJournal(XMLFileList[cnt].FullName);
                // A true result sends the file to Archive, and false sends it to Error. Files that
                // arrive after the list was taken wait for the next pass.
                if (posJournal.ProcessJournal())
                {
                    XMLFilesService.ArchiveXmlFile(XMLFileList[cnt], XMLFileArchivePath);
                }
                else
                {
                    XMLFilesService.ArchiveXmlFile(XMLFileList[cnt], XMLFileErrorPath);
                }
            }
        }
    }
}
