/*
 * Holds one row of tank dip readings: seven header values (site, date, time, POS, shift, operator,
 * sequence number) plus ten numbered pairs of an integer dip and a product string. An instance is
 * filled from explicit arguments, from an IDataReader row, from an IDictionary, or value by value
 * through the setters. The reader and dictionary paths use the same keys that Items produces and
 * PropertyInformation lists. Their fallbacks (Int32.MinValue, Int16.MinValue,
 * MxConstants.DATETIME_NULL and null) match the values held by the shared Empty instance. A setter
 * that stores a new value passes its name to OnPropertyChanged and drops the cached Items
 * dictionary, so Items is rebuilt from the fields on its next read.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using System.Xml.Serialization;

using RENVATEC.Utilities;

using Brinofen.Common.Data;
using Brinofen.Common.Domain;

namespace Brinofen.POS.Breeze.BusinessObjects
{
  /// <summary>
  /// Marked Serializable so formatters that honour the attribute can persist instances; such
  /// formatters copy the private instance fields, including the _items cache, and skip the static
  /// _empty.
  /// </summary>
  [Serializable()]
  public class TankDips: EntityBase
  {
    /// <summary>
    /// Every backing field carries DebuggerBrowsable Never, which hides it from debugger variable
    /// windows so that only the public properties show there.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _site;
    /// <summary>
    /// FullDate uses only the calendar day of this value; any time-of-day it holds is ignored
    /// there.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime _date;
    /// <summary>
    /// FullDate uses only the time-of-day of this value; its own date part is ignored there.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime _time;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _pOSId;
    /// <summary>
    /// Shift and OperatorID are Int16, so their fallback is Int16.MinValue (-32768) rather than
    /// Int32.MinValue.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int16 _shift;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int16 _operatorID;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _sequenceNumber;
    /// <summary>
    /// Dip n and Prod n form a pair with a shared index; constructors, Items, Empty and
    /// PropertyInformation all handle the ten pairs together and in the same order.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip1;
    /// <summary>
    /// Product fields fall back to null rather than to a numeric sentinel.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod1;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip2;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod2;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip3;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod3;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip4;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod4;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip5;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod5;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip6;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod6;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip7;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod7;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip8;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod8;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip9;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod9;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _dip10;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _prod10;

    /// <summary>
    /// Built on the first read of Empty and then returned to every caller; being static, it is not
    /// part of any instance's data.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private static TankDips _empty;

    /// <summary>
    /// Cache behind Items; null means the next read of Items rebuilds it from the fields. Every
    /// setter that stores a changed value resets it to null.
    /// </summary>
    private Dictionary<string, object> _items;

    #region READ ONLY PROPERTIES

    /// <summary>
    /// Adds the time-of-day of Time to midnight of Date's day. For example, Date holding some day
    /// at 17:00 and Time holding 09:30:00 on any other day gives Date's day at 09:30:00. It is
    /// computed on each read, so it cannot go stale and needs no entry in Items. The Kind of the
    /// result comes from Date.
    /// </summary>
    public virtual DateTime FullDate
    {
      get
      {
        return _date.Date + _time.TimeOfDay;
      }
    }

    #endregion

    #region READ WRITE PROPERTIES

    public virtual Int32 Site
    {
      get
      {
        return _site;
      }
      set
      {
        // Int32 can never be null, so the null tests here are never true and the condition comes
        // down to !_site.Equals(value). Setting Site to 5 while it holds 5 does nothing; setting
        // it to 6 stores 6, raises the change and clears the cache.
        if (_site == null && value != null || (value != null && !_site.Equals(value) || value == null && _site != null))
        {
          _site = value;
          // The notification is raised after the field is stored, so a handler that reads Site
          // sees the new value.
          OnPropertyChanged("Site");

          // Clearing the cache after the assignment makes the next Items read carry the new Site;
          // without it Items would keep returning the old value.
          _items = null;
        }
      }
    }

    public virtual DateTime Date
    {
      get
      {
        return _date;
      }
      set
      {
        // DateTime.Equals compares ticks only and ignores Kind. A new value with the same ticks
        // but a different Kind therefore counts as unchanged and is not stored.
        if (_date == null && value != null || (value != null && !_date.Equals(value) || value == null && _date != null))
        {
          _date = value;
          // Changing Date also moves FullDate, but no separate notification is raised for
          // FullDate.
          OnPropertyChanged("Date");

          _items = null;
        }
      }
    }

    public virtual DateTime Time
    {
      get
      {
        return _time;
      }
      set
      {
        // The whole DateTime is compared here, even though FullDate uses only its clock time. A
        // new Time with the same clock time on a different day still counts as a change and clears
        // the cache.
        if (_time == null && value != null || (value != null && !_time.Equals(value) || value == null && _time != null))
        {
          _time = value;
          OnPropertyChanged("Time");

          _items = null;
        }
      }
    }

    public virtual Int32 POSId
    {
      get
      {
        return _pOSId;
      }
      set
      {
        if (_pOSId == null && value != null || (value != null && !_pOSId.Equals(value) || value == null && _pOSId != null))
        {
          _pOSId = value;
          OnPropertyChanged("POSId");

          _items = null;
        }
      }
    }

    public virtual Int16 Shift
    {
      get
      {
        return _shift;
      }
      set
      {
        // Both operands are Int16, so the comparison is a plain 16-bit value match.
        if (_shift == null && value != null || (value != null && !_shift.Equals(value) || value == null && _shift != null))
        {
          _shift = value;
          OnPropertyChanged("Shift");

          _items = null;
        }
      }
    }

    public virtual Int16 OperatorID
    {
      get
      {
        return _operatorID;
      }
      set
      {
        if (_operatorID == null && value != null || (value != null && !_operatorID.Equals(value) || value == null && _operatorID != null))
        {
          _operatorID = value;
          OnPropertyChanged("OperatorID");

          _items = null;
        }
      }
    }

    public virtual Int32 SequenceNumber
    {
      get
      {
        return _sequenceNumber;
      }
      set
      {
        if (_sequenceNumber == null && value != null || (value != null && !_sequenceNumber.Equals(value) || value == null && _sequenceNumber != null))
        {
          _sequenceNumber = value;
          OnPropertyChanged("SequenceNumber");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip1
    {
      get
      {
        return _dip1;
      }
      set
      {
        // No range check is made; any Int32, including the Int32.MinValue fallback, is stored as
        // given.
        if (_dip1 == null && value != null || (value != null && !_dip1.Equals(value) || value == null && _dip1 != null))
        {
          _dip1 = value;
          OnPropertyChanged("Dip1");

          _items = null;
        }
      }
    }

    public virtual String Prod1
    {
      get
      {
        return _prod1;
      }
      set
      {
        // For strings all three tests matter. null to "A" passes the first, "A" to "B" passes the
        // second, "A" to null passes the third, and null to null or "A" to "A" passes none.
        // String.Equals is ordinal and case-sensitive, so "a" after "A" counts as a change.
        if (_prod1 == null && value != null || (value != null && !_prod1.Equals(value) || value == null && _prod1 != null))
        {
          _prod1 = value;
          OnPropertyChanged("Prod1");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip2
    {
      get
      {
        return _dip2;
      }
      set
      {
        if (_dip2 == null && value != null || (value != null && !_dip2.Equals(value) || value == null && _dip2 != null))
        {
          _dip2 = value;
          OnPropertyChanged("Dip2");

          _items = null;
        }
      }
    }

    public virtual String Prod2
    {
      get
      {
        return _prod2;
      }
      set
      {
        if (_prod2 == null && value != null || (value != null && !_prod2.Equals(value) || value == null && _prod2 != null))
        {
          _prod2 = value;
          OnPropertyChanged("Prod2");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip3
    {
      get
      {
        return _dip3;
      }
      set
      {
        if (_dip3 == null && value != null || (value != null && !_dip3.Equals(value) || value == null && _dip3 != null))
        {
          _dip3 = value;
          OnPropertyChanged("Dip3");

          _items = null;
        }
      }
    }

    public virtual String Prod3
    {
      get
      {
        return _prod3;
      }
      set
      {
        if (_prod3 == null && value != null || (value != null && !_prod3.Equals(value) || value == null && _prod3 != null))
        {
          _prod3 = value;
          OnPropertyChanged("Prod3");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip4
    {
      get
      {
        return _dip4;
      }
      set
      {
        if (_dip4 == null && value != null || (value != null && !_dip4.Equals(value) || value == null && _dip4 != null))
        {
          _dip4 = value;
          OnPropertyChanged("Dip4");

          _items = null;
        }
      }
    }

    public virtual String Prod4
    {
      get
      {
        return _prod4;
      }
      set
      {
        if (_prod4 == null && value != null || (value != null && !_prod4.Equals(value) || value == null && _prod4 != null))
        {
          _prod4 = value;
          OnPropertyChanged("Prod4");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip5
    {
      get
      {
        return _dip5;
      }
      set
      {
        if (_dip5 == null && value != null || (value != null && !_dip5.Equals(value) || value == null && _dip5 != null))
        {
          _dip5 = value;
          OnPropertyChanged("Dip5");

          _items = null;
        }
      }
    }

    public virtual String Prod5
    {
      get
      {
        return _prod5;
      }
      set
      {
        if (_prod5 == null && value != null || (value != null && !_prod5.Equals(value) || value == null && _prod5 != null))
        {
          _prod5 = value;
          OnPropertyChanged("Prod5");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip6
    {
      get
      {
        return _dip6;
      }
      set
      {
        if (_dip6 == null && value != null || (value != null && !_dip6.Equals(value) || value == null && _dip6 != null))
        {
          _dip6 = value;
          OnPropertyChanged("Dip6");

          _items = null;
        }
      }
    }

    public virtual String Prod6
    {
      get
      {
        return _prod6;
      }
      set
      {
        if (_prod6 == null && value != null || (value != null && !_prod6.Equals(value) || value == null && _prod6 != null))
        {
          _prod6 = value;
          OnPropertyChanged("Prod6");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip7
    {
      get
      {
        return _dip7;
      }
      set
      {
        if (_dip7 == null && value != null || (value != null && !_dip7.Equals(value) || value == null && _dip7 != null))
        {
          _dip7 = value;
          OnPropertyChanged("Dip7");

          _items = null;
        }
      }
    }

    public virtual String Prod7
    {
      get
      {
        return _prod7;
      }
      set
      {
        // An empty string and null differ here: moving from "" to null passes the third test,
        // raises the change, and leaves Items holding null.
        if (_prod7 == null && value != null || (value != null && !_prod7.Equals(value) || value == null && _prod7 != null))
        {
          _prod7 = value;
          OnPropertyChanged("Prod7");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip8
    {
      get
      {
        return _dip8;
      }
      set
      {
        if (_dip8 == null && value != null || (value != null && !_dip8.Equals(value) || value == null && _dip8 != null))
        {
          _dip8 = value;
          OnPropertyChanged("Dip8");

          _items = null;
        }
      }
    }

    public virtual String Prod8
    {
      get
      {
        return _prod8;
      }
      set
      {
        if (_prod8 == null && value != null || (value != null && !_prod8.Equals(value) || value == null && _prod8 != null))
        {
          _prod8 = value;
          OnPropertyChanged("Prod8");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip9
    {
      get
      {
        return _dip9;
      }
      set
      {
        if (_dip9 == null && value != null || (value != null && !_dip9.Equals(value) || value == null && _dip9 != null))
        {
          _dip9 = value;
          OnPropertyChanged("Dip9");

          _items = null;
        }
      }
    }

    public virtual String Prod9
    {
      get
      {
        return _prod9;
      }
      set
      {
        if (_prod9 == null && value != null || (value != null && !_prod9.Equals(value) || value == null && _prod9 != null))
        {
          _prod9 = value;
          OnPropertyChanged("Prod9");

          _items = null;
        }
      }
    }

    public virtual Int32 Dip10
    {
      get
      {
        return _dip10;
      }
      set
      {
        if (_dip10 == null && value != null || (value != null && !_dip10.Equals(value) || value == null && _dip10 != null))
        {
          _dip10 = value;
          OnPropertyChanged("Dip10");

          _items = null;
        }
      }
    }

    public virtual String Prod10
    {
      get
      {
        return _prod10;
      }
      set
      {
        // This is the last of the ten pairs. A new pair has to be added in the same way to the
        // fields, all three data constructors, Items, Empty and PropertyInformation, or those
        // members fall out of step.
        if (_prod10 == null && value != null || (value != null && !_prod10.Equals(value) || value == null && _prod10 != null))
        {
          _prod10 = value;
          OnPropertyChanged("Prod10");

          _items = null;
        }
      }
    }
    #endregion

    #region CONSTRUCTORS

    /// <summary>
    /// Sets none of the fields declared here, so they start at CLR defaults (0, DateTime.MinValue,
    /// null), not at the fallbacks that Empty and the data constructors use. _items starts null.
    /// </summary>
    public TankDips()
      : base()
    {
    }

    /// <summary>
    /// Copies every argument straight into its field, bypassing the setters. No equality test or
    /// change notification runs, and _items is still null, so the first Items read builds it from
    /// these values.
    /// </summary>
    public TankDips(Int32 site,
      DateTime date,
      DateTime time,
      Int32 pOSId,
      Int16 shift,
      Int16 operatorID,
      Int32 sequenceNumber,
      Int32 dip1,
      String prod1,
      Int32 dip2,
      String prod2,
      Int32 dip3,
      String prod3,
      Int32 dip4,
      String prod4,
      Int32 dip5,
      String prod5,
      Int32 dip6,
      String prod6,
      Int32 dip7,
      String prod7,
      Int32 dip8,
      String prod8,
      Int32 dip9,
      String prod9,
      Int32 dip10,
      String prod10)
      : this()
    {
      _site = site;
      _date = date;
      _time = time;
      _pOSId = pOSId;
      _shift = shift;
      _operatorID = operatorID;
      _sequenceNumber = sequenceNumber;
      _dip1 = dip1;
      _prod1 = prod1;
      _dip2 = dip2;
      _prod2 = prod2;
      _dip3 = dip3;
      _prod3 = prod3;
      _dip4 = dip4;
      _prod4 = prod4;
      _dip5 = dip5;
      _prod5 = prod5;
      _dip6 = dip6;
      _prod6 = prod6;
      _dip7 = dip7;
      _prod7 = prod7;
      _dip8 = dip8;
      _prod8 = prod8;
      _dip9 = dip9;
      _prod9 = prod9;
      _dip10 = dip10;
      _prod10 = prod10;
    }

    /// <summary>
    /// Reads one column per field through DataHelper.TryGetValueFromReader, passing as fallback the
    /// same value Empty holds for that field. The fields are assigned directly, so no change
    /// notifications are raised.
    /// </summary>
    public TankDips(IDataReader reader, Boolean closeAfterRead)
      : this()
    {
      _site = DataHelper.TryGetValueFromReader<Int32>(reader, "Site", Int32.MinValue);
      // Date and Time come from separate columns; FullDate joins them only when it is read.
      _date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
      _time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
      _pOSId = DataHelper.TryGetValueFromReader<Int32>(reader, "POSId", Int32.MinValue);
      _shift = DataHelper.TryGetValueFromReader<Int16>(reader, "Shift", Int16.MinValue);
      _operatorID = DataHelper.TryGetValueFromReader<Int16>(reader, "OperatorID", Int16.MinValue);
      _sequenceNumber = DataHelper.TryGetValueFromReader<Int32>(reader, "SequenceNumber", Int32.MinValue);
      _dip1 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip1", Int32.MinValue);
      // Product columns fall back to null, so an entity built from a row without a product value
      // looks the same as Empty for that field.
      _prod1 = DataHelper.TryGetValueFromReader<String>(reader, "Prod1", null);
      _dip2 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip2", Int32.MinValue);
      _prod2 = DataHelper.TryGetValueFromReader<String>(reader, "Prod2", null);
      _dip3 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip3", Int32.MinValue);
      _prod3 = DataHelper.TryGetValueFromReader<String>(reader, "Prod3", null);
      _dip4 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip4", Int32.MinValue);
      _prod4 = DataHelper.TryGetValueFromReader<String>(reader, "Prod4", null);
      _dip5 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip5", Int32.MinValue);
      _prod5 = DataHelper.TryGetValueFromReader<String>(reader, "Prod5", null);
      _dip6 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip6", Int32.MinValue);
      _prod6 = DataHelper.TryGetValueFromReader<String>(reader, "Prod6", null);
      _dip7 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip7", Int32.MinValue);
      _prod7 = DataHelper.TryGetValueFromReader<String>(reader, "Prod7", null);
      _dip8 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip8", Int32.MinValue);
      _prod8 = DataHelper.TryGetValueFromReader<String>(reader, "Prod8", null);
      _dip9 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip9", Int32.MinValue);
      _prod9 = DataHelper.TryGetValueFromReader<String>(reader, "Prod9", null);
      _dip10 = DataHelper.TryGetValueFromReader<Int32>(reader, "Dip10", Int32.MinValue);
      _prod10 = DataHelper.TryGetValueFromReader<String>(reader, "Prod10", null);

      // Closing ends the caller's use of the reader. Pass false when the same reader must go on to
      // further rows or result sets.
      if (closeAfterRead)
      {
        reader.Close();
      }
    }

    /// <summary>
    /// Overload that always closes the reader once this row's values have been taken.
    /// </summary>
    public TankDips(IDataReader reader)
      : this(reader, true)
    {
    }

    /// <summary>
    /// Dictionary counterpart of the reader constructor, using the same keys and fallbacks through
    /// DataHelper.TryGetValueFromDictionary. Keys are the property names, as produced by Items.
    /// </summary>
    public TankDips(System.Collections.IDictionary dictionary)
      : this()
    {
      _site = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Site", Int32.MinValue);
      _date = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Date", MxConstants.DATETIME_NULL);
      _time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Time", MxConstants.DATETIME_NULL);
      _pOSId = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "POSId", Int32.MinValue);
      _shift = DataHelper.TryGetValueFromDictionary<Int16>(dictionary, "Shift", Int16.MinValue);
      _operatorID = DataHelper.TryGetValueFromDictionary<Int16>(dictionary, "OperatorID", Int16.MinValue);
      _sequenceNumber = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "SequenceNumber", Int32.MinValue);
      _dip1 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip1", Int32.MinValue);
      _prod1 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod1", null);
      _dip2 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip2", Int32.MinValue);
      _prod2 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod2", null);
      _dip3 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip3", Int32.MinValue);
      _prod3 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod3", null);
      _dip4 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip4", Int32.MinValue);
      _prod4 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod4", null);
      _dip5 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip5", Int32.MinValue);
      _prod5 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod5", null);
      _dip6 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip6", Int32.MinValue);
      _prod6 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod6", null);
      _dip7 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip7", Int32.MinValue);
      _prod7 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod7", null);
      _dip8 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip8", Int32.MinValue);
      _prod8 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod8", null);
      _dip9 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip9", Int32.MinValue);
      _prod9 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod9", null);
      _dip10 = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Dip10", Int32.MinValue);
      _prod10 = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Prod10", null);
    }

    #endregion

    #region HELPER METHODS

    /// <summary>
    /// XmlIgnore keeps XmlSerializer from trying to write or read this dictionary; that serializer
    /// does not handle Dictionary types.
    /// </summary>
    [XmlIgnore]
    public override Dictionary<string, object> Items
    {
      get
      {
        // Rebuilt on the first read after construction or after any setter that changes a value.
        // Reads in between return the same instance.
        if (_items == null)
        {
          // Keys are added with Add, which throws on a duplicate, so each name may appear once.
          // Value-type fields are boxed copies, so editing an entry does not change the entity.
          _items = new Dictionary<string, object>();
          _items.Add("Site", _site);
          _items.Add("Date", _date);
          _items.Add("Time", _time);
          _items.Add("POSId", _pOSId);
          _items.Add("Shift", _shift);
          _items.Add("OperatorID", _operatorID);
          _items.Add("SequenceNumber", _sequenceNumber);
          _items.Add("Dip1", _dip1);
          _items.Add("Prod1", _prod1);
          _items.Add("Dip2", _dip2);
          _items.Add("Prod2", _prod2);
          _items.Add("Dip3", _dip3);
          _items.Add("Prod3", _prod3);
          _items.Add("Dip4", _dip4);
          _items.Add("Prod4", _prod4);
          _items.Add("Dip5", _dip5);
          _items.Add("Prod5", _prod5);
          _items.Add("Dip6", _dip6);
          _items.Add("Prod6", _prod6);
          _items.Add("Dip7", _dip7);
          _items.Add("Prod7", _prod7);
          _items.Add("Dip8", _dip8);
          _items.Add("Prod8", _prod8);
          _items.Add("Dip9", _dip9);
          _items.Add("Prod9", _prod9);
          _items.Add("Dip10", _dip10);
          _items.Add("Prod10", _prod10);
        }

        // The cached dictionary is returned by reference. A change a caller makes to it stays
        // visible to other readers until a setter clears the cache.
        return _items;
      }
    }

    #endregion

    #region STATIC PROPERTIES

    /// <summary>
    /// A shared instance whose fields all hold the fallback values used by the reader and
    /// dictionary constructors, so it can be compared field by field with a loaded entity.
    /// </summary>
    public static TankDips Empty
    {
      get
      {
        if (_empty == null)
        {
          _empty = new TankDips();
          // These assignments go through the setters. Moving Site from its default 0 to
          // Int32.MinValue is a change, so OnPropertyChanged runs and _items is cleared. Setting
          // Prod1 to null when it is already null passes no test and does nothing.
          _empty.Site = Int32.MinValue;
          _empty.Date = MxConstants.DATETIME_NULL;
          _empty.Time = MxConstants.DATETIME_NULL;
          _empty.POSId = Int32.MinValue;
          _empty.Shift = Int16.MinValue;
          _empty.OperatorID = Int16.MinValue;
          _empty.SequenceNumber = Int32.MinValue;
          _empty.Dip1 = Int32.MinValue;
          _empty.Prod1 = null;
          _empty.Dip2 = Int32.MinValue;
          _empty.Prod2 = null;
          _empty.Dip3 = Int32.MinValue;
          _empty.Prod3 = null;
          _empty.Dip4 = Int32.MinValue;
          _empty.Prod4 = null;
          _empty.Dip5 = Int32.MinValue;
          _empty.Prod5 = null;
          _empty.Dip6 = Int32.MinValue;
          _empty.Prod6 = null;
          _empty.Dip7 = Int32.MinValue;
          _empty.Prod7 = null;
          _empty.Dip8 = Int32.MinValue;
          _empty.Prod8 = null;
          _empty.Dip9 = Int32.MinValue;
          _empty.Prod9 = null;
          _empty.Dip10 = Int32.MinValue;
          _empty.Prod10 = null;
        }

        // The same instance is returned on every call, so reference comparison with Empty works. A
        // change made through its public setters is seen by every later caller of Empty.
        return _empty;
      }
    }

    #endregion

    #region STATIC METHODS

    /// <summary>
    /// Collects the PropertyInfo of each property by name, in the same order as Items and the
    /// constructors. Type.GetProperty returns null for a name it cannot find, so a renamed property
    /// whose string is not updated here passes null to Add instead of failing.
    /// </summary>
    public static PropertyInfoCollection PropertyInformation()
    {
      PropertyInfoCollection collection = new PropertyInfoCollection();
      Type entityType = typeof(TankDips);
      collection.Add(entityType.GetProperty("Site"));
      collection.Add(entityType.GetProperty("Date"));
      collection.Add(entityType.GetProperty("Time"));
      collection.Add(entityType.GetProperty("POSId"));
      collection.Add(entityType.GetProperty("Shift"));
      collection.Add(entityType.GetProperty("OperatorID"));
      collection.Add(entityType.GetProperty("SequenceNumber"));
      collection.Add(entityType.GetProperty("Dip1"));
      collection.Add(entityType.GetProperty("Prod1"));
      collection.Add(entityType.GetProperty("Dip2"));
      collection.Add(entityType.GetProperty("Prod2"));
      collection.Add(entityType.GetProperty("Dip3"));
      collection.Add(entityType.GetProperty("Prod3"));
      collection.Add(entityType.GetProperty("Dip4"));
      collection.Add(entityType.GetProperty("Prod4"));
      collection.Add(entityType.GetProperty("Dip5"));
      collection.Add(entityType.GetProperty("Prod5"));
      collection.Add(entityType.GetProperty("Dip6"));
      collection.Add(entityType.GetProperty("Prod6"));
      collection.Add(entityType.GetProperty("Dip7"));
      collection.Add(entityType.GetProperty("Prod7"));
      collection.Add(entityType.GetProperty("Dip8"));
      collection.Add(entityType.GetProperty("Prod8"));
      collection.Add(entityType.GetProperty("Dip9"));
      collection.Add(entityType.GetProperty("Prod9"));
      collection.Add(entityType.GetProperty("Dip10"));
      collection.Add(entityType.GetProperty("Prod10"));

      return collection;
    }

    /// <summary>
    /// Returns the same list as PropertyInformation, since reader column names and property names
    /// are identical for this type.
    /// </summary>
    public static PropertyInfoCollection ReaderPropertyInformation()
    {
      return PropertyInformation();
    }
    #endregion
  }
}
