using System.IO;

using Brinofen.Services.LiveLink;

namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// Provides a way to process any one of a variety of movement reports (encompassed by 
    /// the MovementReport class) found in the movementFilePath directory (initialized from 
    /// configuration properties stored in the app.config file.)
    /// </summary>
    public class NAXMLMovement
    {
        #region fields describing target directory
        /// <summary>
        /// Gets or sets the path for xml files
        /// </summary>
        string XMLFilePath { get; set; }

        /// <summary>
        /// Gets or sets the path for archival of processed xml files
        /// </summary>
        string XMLFileArchivePath { get; set; }

        /// <summary>
        /// Gets or sets the path to store xml files that fail to be processed
        /// </summary>
        string XMLFileErrorPath { get; set; }

        /// <summary>
        /// File mask for locating Fuel Grade Movement XML files
        /// </summary>
        string FuelGradeMovementXMLFileMask = "FGM*.xml";

        /// <summary>
        /// File mask for locating Fuel Product Movement XML files
        /// </summary>
        string FuelProductMovementXMLFileMask = "FPM*.xml";

        /// <summary>
        /// File mask for locating Tank Product Movement XML files
        /// </summary>
        string TankProductMovementXMLFileMask = "TPM*.xml";
        
        /// <summary>
        /// File mask for locating Fuel Grade Price Movement XML files
        /// </summary>
        string FuelGradePriceMovementXMLFileMask = "FGPM*.xml";

        #endregion

        #region constructor 
        /// <summary>
        /// Initializes a new instance of the NAXMLMovement class.
        /// </summary>
        public NAXMLMovement()
        {
            // Read once when the instance is built; a later setting change needs a new instance.
            XMLFilePath = NAXMLConfiguration.NAXMLMovementFilePath;

            // Archive and Error sit under the scanned folder.
            XMLFileArchivePath = System.IO.Path.Combine(XMLFilePath, "Archive");
            XMLFileErrorPath = System.IO.Path.Combine(XMLFilePath, "Error");
        }
        #endregion

        #region Process Movement Reports
        /// <summary>
        /// Attempts to process any supported movement from the directory specified in configuration.
        /// </summary>
        public void Process()
        {
            // Process Fuel Grade Movement Reports
            this.ProcessFiles<MovementReport>(XMLFilesService.GetXmlFileList(this.XMLFilePath, this.FuelGradeMovementXMLFileMask));

            // Process Fuel Product Movement Reports
            this.ProcessFiles<MovementReport>(XMLFilesService.GetXmlFileList(this.XMLFilePath, this.FuelProductMovementXMLFileMask));

            // Process Tank Product Movement Reports
            this.ProcessFiles<MovementReport>(XMLFilesService.GetXmlFileList(this.XMLFilePath, this.TankProductMovementXMLFileMask));

            // Process Fuel Grade Price Movement Reports
            this.ProcessFiles<FuelPriceMovementReport>(XMLFilesService.GetXmlFileList(this.XMLFilePath, this.FuelGradePriceMovementXMLFileMask));

            // Remove old archive movements
            if (NAXMLConfiguration.NAXMLDaysBeforeObsolete != 0)
            {
                // Purges both the Archive and Error folders by the same age limit.
                XMLFilesService.DeleteArchivedXmlFiles(this.XMLFileArchivePath, NAXMLConfiguration.NAXMLDaysBeforeObsolete);
                XMLFilesService.DeleteArchivedXmlFiles(this.XMLFileErrorPath, NAXMLConfiguration.NAXMLDaysBeforeObsolete);
            }
        }
        #endregion

        #region private methods
        /// <summary>
        /// Process one type of movement report
        /// </summary>
        void ProcessFiles<T>(FileInfo[] xmlFileList) where T : MovementReport, new()
        {
            // A missing list skips this report type without error.
            if (xmlFileList == null)
            {
                return;
            }

            for (int i = 0; i < xmlFileList.Length; i++)
            {
                // A new reader per file so no state from an earlier file is carried over.
                T transport = new T();
                transport.XMLFileName = xmlFileList[i].FullName;
                // Every file is moved out of the scanned folder, success or not, so it is not read
                // twice.
                if (transport.ProcessMovement())
                {
                    XMLFilesService.ArchiveXmlFile(xmlFileList[i], this.XMLFileArchivePath);
                }
                else
                {
                    XMLFilesService.ArchiveXmlFile(xmlFileList[i], this.XMLFileErrorPath);
                }
            }
        }
        #endregion
    }
}
