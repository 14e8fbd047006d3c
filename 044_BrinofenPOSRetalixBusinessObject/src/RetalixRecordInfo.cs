/*
 * Wraps one record as a list of text fields and reads its first four positions as the site number,
 * batch ID, batch date and record type number. The constructor fills those values through the
 * typed GetFieldValue overloads. Callers then use the same overloads to read further fields by
 * position. Each overload returns its supplied default and false when the field is missing or will
 * not parse, instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brinofen.Common.Logging;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  public class RetalixRecordInfo
  {
    /// <summary>
    /// Positions of the leading fields shared by every record; _minimumFieldCount matches their
    /// count.
    /// </summary>
    private enum RetalixRecordIndex
    {
      SiteNumber = 0, // Record[0]
      BatchID = 1, // Record[1]
      BatchDate = 2, // Record[2]
      RecordTypeNumber = 3 // Record[3]
    }
    private const int _minimumFieldCount = 4;

    private int _siteNumber;
    public int SiteNumber { get { return _siteNumber; } }

    private int _batchID;
    public int BatchID { get { return _batchID; } }

    private DateTime _batchDate;
    public DateTime BatchDate { get { return _batchDate; } }

    private RetalixRecordType _recordType;
    private int _recordTypeNumber;

    public int RecordTypeNumber { get { return _recordTypeNumber; } }
    public RetalixRecordType RecordType { get { return _recordType; } }

    private List<string> _fieldData;
    public List<string> FieldData { get { return _fieldData; } }

    /// <summary>
    /// With fewer than four fields, _fieldData stays null and the type is NotDefined, so every
    /// later GetFieldValue call returns its default and false.
    /// </summary>
    public RetalixRecordInfo(List<string> fields)
    {
      if (fields.Count < _minimumFieldCount)
      {
        _recordType = RetalixRecordType.NotDefined;
        return;
      }
      // The caller's list is kept by reference, so FieldData and later reads see any changes the
      // caller makes to it.
      _fieldData = fields;

      string tmp = string.Empty;
      GetFieldValue((int)RetalixRecordIndex.SiteNumber, out _siteNumber, 0);
      GetFieldValue((int)RetalixRecordIndex.BatchID, out _batchID, 0);
      GetFieldValue((int)RetalixRecordIndex.BatchDate, out tmp, string.Empty);
      GetFieldValue((int)RetalixRecordIndex.RecordTypeNumber, out _recordTypeNumber, 0);
      // An empty date field leaves BatchDate at DateTime.MinValue; a non-empty one that does not
      // match RetalixConfiguration.RetalixDateFormat makes ParseExact throw.
      if (!string.IsNullOrEmpty(tmp))
      {
        _batchDate = DateTime.ParseExact(tmp, RetalixConfiguration.RetalixDateFormat, null);
      }
      // A type number that is not a defined RetalixRecordType value maps to NotDefined; this
      // includes the 0 default from an unparsable field, unless 0 is itself defined.
      if (!Enum.IsDefined(typeof(RetalixRecordType), _recordTypeNumber))
      {
        _recordType = RetalixRecordType.NotDefined;
        return;
      }
      _recordType = (RetalixRecordType)_recordTypeNumber;
    }

    /// <summary>
    /// Example: with fields ["12", "x"], index 0 gives 12 and true, while index 1 and index 5 both
    /// give the default and false.
    /// </summary>
    public bool GetFieldValue(int index, out int outValue, int defaultValue)
    {
      if (_fieldData == null || _fieldData.Count <= index)
      {
        outValue = defaultValue;
        return false;
      }
      if (!int.TryParse(_fieldData[index], out outValue))
      {
        outValue = defaultValue;
        return false;
      }
      return true;
    }

    public bool GetFieldValue(int index, out double outValue, double defaultValue)
    {
      if (_fieldData == null || _fieldData.Count <= index)
      {
        outValue = defaultValue;
        return false;
      }
      if (!double.TryParse(_fieldData[index], out outValue))
      {
        outValue = defaultValue;
        return false;
      }
      return true;
    }

    public bool GetFieldValue(int index, out decimal outValue, decimal defaultValue)
    {
      if (_fieldData == null || _fieldData.Count <= index)
      {
        outValue = defaultValue;
        return false;
      }
      if (!decimal.TryParse(_fieldData[index], out outValue))
      {
        outValue = defaultValue;
        return false;
      }
      return true;
    }

    public bool GetFieldValue(int index, out long outValue, long defaultValue)
    {
      if (_fieldData == null || _fieldData.Count <= index)
      {
        outValue = defaultValue;
        return false;
      }
      if (!long.TryParse(_fieldData[index], out outValue))
      {
        outValue = defaultValue;
        return false;
      }
      return true;
    }

    public bool GetFieldValue(int index, out DateTime outValue, DateTime defaultValue)
    {
      if (_fieldData == null || _fieldData.Count <= index)
      {
        outValue = defaultValue;
        return false;
      }
      if (!DateTime.TryParse(_fieldData[index], out outValue))
      {
        outValue = defaultValue;
        return false;
      }
      return true;
    }

    /// <summary>
    /// Unlike the numeric overloads this never fails on content: any field within range comes back
    /// trimmed, with true.
    /// </summary>
    public bool GetFieldValue(int index, out string outValue, string defaultValue)
    {
      if (_fieldData == null || _fieldData.Count <= index)
      {
        outValue = defaultValue;
        return false;
      }
      outValue = _fieldData[index].Trim();
      return true;
    }
  }
}
