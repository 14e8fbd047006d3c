/*
 * The constructor deserializes one SOSToThirdParty export file into a document. ProcessSOS later
 * runs each SpeedOfService entry in that document. The constructor reports failures instead of
 * throwing, so a missing entity or an unreadable file leaves the document null. ProcessSOS then
 * does nothing and returns true.
 */
using System;
using Brinofen.BusinessObjects.LiveLink;
using System.Xml.Serialization;
using Brinofen.POS.Common;
using System.IO;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.RPOS
{
  public class SOSToThirdPartyXML
  {
    #region properties
    private SOSToThirdParty.RadiantDocument SOSToThirdParty { get; set; }
    private string FileName { get; set; }
    private int EntityId { get; set; }
    #endregion

    public SOSToThirdPartyXML(string fileName)
    {
      this.FileName = fileName;

      EntityId = StoreInfoService.GetEntityId();
      // An entity id below 1 returns before the file is opened, which leaves the document null.
      if (EntityId < 1)
        return;

      try
      {
        using (StreamReader sr = new StreamReader(fileName))
        {
          XmlSerializer xSerializer = new XmlSerializer(typeof(SOSToThirdParty.RadiantDocument));
          SOSToThirdParty = ((SOSToThirdParty.RadiantDocument)(xSerializer.Deserialize(sr)));
          sr.Close();
        }
      }
      catch (Exception ex)
      {
        POSHelper.OnError(EntityId, "SOSToThirdParty Export XML File Error", string.Format("Failed to Open SOSToThirdParty Export XML File [{0}]. Exception: {1}", fileName, ex), string.Empty);        
      }
    }

    /// <summary>
    /// Processes each entry separately. An exception from one entry is reported and sets the result
    /// to false, but the loop continues with the next entry. The result is true when the SOS switch
    /// is off or there is nothing to process.
    /// </summary>
    public bool ProcessSOS()
    {
        bool result = true;
        if ((SOSToThirdParty != null) && (SOSToThirdParty.SpeedOfService != null) && (RPOSConfiguration.RPOSProcessSOS))
        {
            foreach (SOSToThirdParty.RadiantDocumentSpeedOfService SOS in SOSToThirdParty.SpeedOfService)
            {
                try
                {
                    SOS.ProcessSOS();
                }
                catch (Exception ex)
                {
                    POSHelper.OnError(EntityId, "SOSToThirdParty Process Error", string.Format("SOSToThirdParty Export XML File {0} Process Error. Exception: {1}", FileName, ex), string.Empty);
                    result = false;
                }
            }
        }
        return result;
    }
  }
}
