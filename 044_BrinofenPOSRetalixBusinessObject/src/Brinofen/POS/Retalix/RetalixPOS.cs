using System;
using System.Collections.Generic;
using System.IO;
using Brinofen.POS.Retalix.BusinessObjects;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
using Brinofen.POS.Retalix.Services;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.Retalix
{
  /// <summary>
  /// Reads a Retalix POS data files and converts the data into internal RENVATEC POS data and saves it in the database.
  /// </summary>
  public class RetalixPOS
  {
    RetalixData _data = null;
    private Dictionary<RetalixRecordType, RetalixRecordHandler> _recordHandlers = null;
    int _entityID = 0;

    /// <summary>
    /// Setup handler dictionary for each record type.
    /// </summary>
    private void InitialiseHandlers()
    {
      // Only initialise the dictionary once
      if (_recordHandlers != null)
      {
        return;
      }

      // Maps each supported record type to its handler. Types recognised but not listed here are
      // read and then dropped silently in ProcessDataLine.
      _recordHandlers = new Dictionary<RetalixRecordType, RetalixRecordHandler>
      {
        { RetalixRecordType.TicketHeaderTransaction, TicketHeader.RecordHandler },
        { RetalixRecordType.TicketItemLinePromotion, TicketItemLinePromotion.RecordHandler },
        { RetalixRecordType.TicketItemLineTransaction, TicketItemLine.RecordHandler },
        { RetalixRecordType.TicketCheckLineTransaction, TicketCheckLine.RecordHandler },
        { RetalixRecordType.TicketControlLineTransaction, TicketControlLine.RecordHandler },
        { RetalixRecordType.TicketCouponLineTransaction, TicketCouponLine.RecordHandler },
        { RetalixRecordType.TicketDiscountLineTransaction, TicketDiscountLine.RecordHandler },
        { RetalixRecordType.TicketTenderLineTransaction, TicketTenderLine.RecordHandler },
        { RetalixRecordType.PumpReadingTransaction, FuelPumpReading.RecordHandler },
        { RetalixRecordType.TankReadingTransaction, FuelTankReading.RecordHandler },
        { RetalixRecordType.TicketReceiptLineTransaction, TicketReceiptLine.RecordHandler },
        { RetalixRecordType.TicketCreditCardLineTransaction, TicketCreditCardLine.RecordHandler },
        { RetalixRecordType.TicketTypeTransaction, TicketType.RecordHandler },
      };
    }

    public void ProcessData(int entityID)
    {
      InitialiseHandlers();

      try
      {
        // Get a list of files to process
        FileInfo[] files = XMLFilesService.GetXmlFileList(RetalixConfiguration.RetalixFilePath, RetalixConfiguration.RetalixFileMask);

        if (files == null || files.Length == 0)
        {
          return;
        }

        // Set only after files are found, so an empty folder leaves the previous entity in place;
        // nothing reads it until InsertData runs.
        _entityID = entityID;

        foreach (FileInfo file in files)
        {
          ProcessDataFile(file);
        }
      }
      catch (Exception ex)
      {
        MxLogger.LogError(MxLogger.LogCategory.File, "Exception occurred processing Retalix data. Exception: {0}", ex.ToString() );
      }
    }

    private void ProcessDataFile(FileInfo dataFile)
    {
      bool success = true;
      // Reset per file so records never carry over into the next file; the first defined record of
      // each file creates the container.
      _data = null;

      try
      {
        List<string> lines = SplitFileContent(dataFile);

        if (lines == null || lines.Count <= 0)
        {
          MxLogger.LogError(MxLogger.LogCategory.File, "No data in Retalix data file ({0})", dataFile.Name);
          return;
        }

        int i = 0;
        foreach (string line in lines)
        {
          // The && short-circuits: after the first failed line every later line is skipped, though
          // data gathered before it is still inserted below.
          success = success && ProcessDataLine(line, ++i);
        }

        if ( !success )
        {
          MxLogger.LogError(MxLogger.LogCategory.File, "Errors occurred in Retalix data file ({0})", dataFile.Name);
        }

        // Ignore any errors and ensure any data is present and insert it all
        if (_data != null && _data.TranslatedData != null && _data.TranslatedData.Count > 0)
        {
          // The result is ignored, so a file whose inserts fail still goes to Archive when every
          // line parsed; only parse failures or exceptions send it to Errors.
          InsertData();
        }
      }
      catch (Exception ex)
      {
        MxLogger.LogError(MxLogger.LogCategory.File, "Exception occurred processing Retalix data file ({0}). Exception: {1}", dataFile.Name, ex.ToString() );
        success = false;
      }
      finally
      {
        // Archive the files
        XMLFilesService.ArchiveXmlFile(dataFile, Path.Combine(RetalixConfiguration.RetalixFilePath, success ? "Archive" : "Errors"));
      }
    }

    private bool ProcessDataLine(string line, int lineNumber)
    {
      bool success = true;

      try
      {
        List<string> fields = SplitLine(line);
        if (fields == null || fields.Count <= 0)
        {
          MxLogger.LogError(MxLogger.LogCategory.File, "No fields in data line #{0}", lineNumber);
          return true;
        }

        RetalixRecordInfo recordInfo = new RetalixRecordInfo( fields );

        if (recordInfo.RecordType == RetalixRecordType.NotDefined)
        {
          // Not supported record type, just skip it
          MxLogger.LogError(MxLogger.LogCategory.File, "Undefined record type at #{0}. RecordTypeNumber ({1}):({2})", lineNumber, recordInfo.RecordTypeNumber, line);
          // Returns true so an unknown record type is logged but does not fail the file or stop
          // later lines.
          return true;
        }

        if (_data == null)
        {
          // The first defined record seeds the container; later records are added to the same
          // instance through the handlers.
          _data = new RetalixData( recordInfo );
        }

        // Normal handling
        if (_recordHandlers.ContainsKey(recordInfo.RecordType))
        {
          _recordHandlers[recordInfo.RecordType](_data, recordInfo);
        }
      }
      catch (Exception ex)
      {
        MxLogger.LogError(MxLogger.LogCategory.File, "Exception occurred processing Retalix data line ({0}), line #{1}. Exception: {2}", line, lineNumber, ex.ToString() );
        success = false;
      }

      return success;
    }

    private bool InsertData()
    {
      bool ok = true;
      foreach (var key in _data.TranslatedData.Keys)
      {
        try
        {
          // Make sure the key is type IRetalixHeader so we can insert the header details
          bool isHeader = false;
          // Checks the runtime type, not the declared key type, so only keys that really implement
          // IRetalixHeader are inserted.
          foreach(var interfaceType in key.GetType().GetInterfaces())
          {
            if (typeof(IRetalixHeader) == interfaceType)
            {
              isHeader = true;
            }
          }

          if (!isHeader)
          {
            MxLogger.LogError(MxLogger.LogCategory.File, "Key is not type IRetalixHeader, transactionID:({0}). Skipping insert for this transaction...", key.TransactionID);
            continue;
          }

          // Create the db records starting with the header (key)
          IRetalixHeader header = (IRetalixHeader)key;
          SalesMainList sales = header.ToSalesMain();
          if( sales == null || sales.Count <= 0 )
          {
            MxLogger.LogError(MxLogger.LogCategory.File, "No data to insert for TransactionID:({0}). Skipping insert for this transaction...", key.TransactionID);
            continue;
          }

          // Now validate the remaining items in the list
          foreach (var item in _data.TranslatedData[key])
          {
            // Detail rows follow the header rows, so sales[0] is always the header row that
            // SalesMainService reads the shared transaction fields from.
            sales.AddRange(item.ToSalesMain(header));
          }

          // Insert the data
          Services.SalesMainService.Insert(sales, _entityID);
        }
        catch (Exception ex)
        {
          MxLogger.LogError(MxLogger.LogCategory.File, "Exception occurred inserting data for TransactionID:({0}). Exception: {1}", key.TransactionID, ex.ToString() );
          ok = false;
        }
      }

      return ok;
    }

    /// <summary>
    /// Splits a file line into fields using the recordFieldSeperator
    /// </summary>
    /// <param name="line">The line to be split into fields</param>
    /// <returns>A list of fields from the line</returns>
    private List<string> SplitLine(string line)
    {
      if (string.IsNullOrEmpty(line))
      {
        return null;
      }

      List<string> data = new List<string>();
      // Empty fields are kept, so "a,,b" gives three fields and positions stay aligned.
      data.AddRange(line.Split( RetalixConfiguration.RetalixFieldSeperator.ToCharArray()));
      return data;
    }

    private List<string> SplitFileContent(FileInfo dataFile)
    {
      string fileContent = System.IO.File.ReadAllText(dataFile.FullName);
      if( string.IsNullOrEmpty( fileContent ) )
      {
        return null;
      }

      List<string> data = new List<string>();
      // A trailing separator leaves a final empty line; SplitLine returns null for it,
      // and ProcessDataLine logs and skips it without failing the file.
      data.AddRange(fileContent.Split(RetalixConfiguration.RetalixLineSeperator.ToCharArray()));
      return data;
    }
  }
}
