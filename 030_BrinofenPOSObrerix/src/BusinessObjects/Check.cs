/*
 * Represents one point-of-sale check and turns it into a flat list of Sales poll records. A check
 * can be built from explicit values, an IDataReader row or a dictionary, and AddDetails then
 * attaches the menu items, tenders, surcharges, discounts, tax, rounding and service charge that
 * belong to it. ToSalesMain writes a header record, then either a single cancel or training
 * record, or the refund, item, staff-amenity, covers, surcharge, discount, tender, tax, rounding,
 * service-charge and speed-of-service records in that order. Every property setter that changes a
 * value raises a change notification and drops the cached Items dictionary, so the dictionary is
 * rebuilt from current values on next read.
 */
#region USING DIRECTIVES

using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.Common.Domain;
using Brinofen.Common.Data;

using RENVATEC.Utilities;         // Log Helper, Constants Helper
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Obrerix;
using Brinofen.POS.Common;
using Brinofen.POS.Obrerix.BusinessObjects;

#endregion

namespace Brinofen.POS.Obrerix.BusinessObjects
{	
	#region Check Class
	/// <summary>
	/// Represents a Check record
  /// </summary>
	[Serializable]
  public class Check : EntityBase
	{
    #region Attributes
    /// <summary>
    /// Set only through AddDetails; these stay null until then, and ToSalesMain skips each of them
    /// while null.
    /// </summary>
    private Tax _tax;
    private Rounding _rounding;
    private ServiceCharge _serviceCharge;

    /// <summary>
    /// Assigned at the start of each ToSalesMain call, before the detail objects are handed this
    /// check, so EntityId reads 0 until the first conversion.
    /// </summary>
    private int _entityId;

    /// <summary>
    /// Hides the backing fields in the debugger so only the matching public properties are shown;
    /// the same attribute is repeated on each field below.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int _chk_seq;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int _chk_num;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int _emp_seq;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int _trans_type_seq;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private string _chk_open;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int _rvc_seq;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int _cov_cnt;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime _chk_open_date_time;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime _chk_clsd_date_time;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int _pc_seq;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private bool _chk_cancelled;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private bool _chk_edited;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private bool _training;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private bool _xfer_chk_num;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private decimal _sub_ttl;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private decimal _other_svc_ttl;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private decimal _tax_ttl;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private decimal _pymnt_ttl;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private string _emplname;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private string _serviceType;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int? _registerId;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int? _rVCNum;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int? _clerkId;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime _businessDay;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private bool _isOverringCheck;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime _subttl_date_time;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int? _drawer_time;

    /// <summary>
    /// Lazily built snapshot behind the Items property; every setter sets it back to null when its
    /// value changes, and the constructors leave it null.
    /// </summary>
    private Dictionary<String, Object> _items;
    #endregion

    /// <summary>
    /// Starts as an empty list so ToSalesMain writes no item records if AddDetails is never called;
    /// AddDetails stores the caller's list reference rather than a copy.
    /// </summary>
    private List<MenuItem> _menuItems = new List<MenuItem>();
    public List<MenuItem> MenuItems { get { return _menuItems; } }

    private List<Tender> _tenders = new List<Tender>();
    public List<Tender> Tenders { get { return _tenders; } }

    /// <summary>
    /// Surcharges and discounts have no public accessor; they are read only inside ToSalesMain.
    /// </summary>
    private List<Surcharge> _surcharges = new List<Surcharge>();

    private List<Discount> _discounts = new List<Discount>();

    /// <summary>
    /// Stays Unknown unless AddDetails supplies a type; its name is written as text on the refund
    /// record.
    /// </summary>
    private PosConst.RefundType _refundType = PosConst.RefundType.Unknown;

    /// <summary>
    /// Both switches are read from configuration when each Check is created and are consulted only
    /// by Count for refund checks.
    /// </summary>
    private bool _refundPositivePollCount = ObrerixConfiguration.ObrerixRefundPositivePollCount;
    private bool _onlyReverseTransactionWhenCheckIsOverring = ObrerixConfiguration.ObrerixOnlyReverseTransactionWhenCheckIsOverring;

    public Int32 EntityId { get { return _entityId; } }

    /// <summary>
    /// Exposes emplname under the name used on every Sales record.
    /// </summary>
    public String ClerkName { get { return emplname; } }

    /// <summary>
    /// Cast to Int32 and written on every Sales record this check produces.
    /// </summary>
    public SalesServiceType SalesServiceType { get; set; }

    /// <summary>
    /// Formats the open time as year-month-day hours:minutes:seconds; this string is the poll date
    /// on every record, including the speed-of-service ones.
    /// </summary>
    public String PollDate
    {
      get
      {
        return chk_open_date_time.ToString("yyyy-MM-dd HH:mm:ss");
      }
    }

    /// <summary>
    /// A zero subtotal is not a refund; only a strictly negative sub_ttl is.
    /// </summary>
    public Boolean IsRefund
    {
      get
      {
        return sub_ttl < 0M;
      }
    }

    /// <summary>
    /// Cancelled or training checks count 0 and ordinary checks count 1. A refund counts 1 when
    /// positive refund counting is on; otherwise, with the overring-only switch on, it counts -1
    /// only for an overring check and 0 for any other, and with both switches off it counts -1.
    /// Example: sub_ttl -20, first switch off, second on, IsOverringCheck false gives 0.
    /// </summary>
    public Int32 Count
    {
      get
      {
        if (chk_cancelled || training)
        {
          return 0;
        }
        else
        {
          if (IsRefund)
          {
            /* 50262148 - option to enable refund positive to count */
            if (_refundPositivePollCount == true) { return 1; }
            else
            {
              /* 50262148 - option to only send reverse transaction when the check is overring */
              if (_onlyReverseTransactionWhenCheckIsOverring == true)
              {
                if (IsOverringCheck == false) { return 0; }
                else { return -1; }
              }
              else
              {
                return -1;
              }
            }
          }
          else
          {
            return 1;
          }
        }
      }
    }

    /// <summary>
    /// Header amount before discounts: sub_ttl plus other_svc_ttl, e.g. 100 + 10 = 110, or 0 for
    /// cancelled and training checks. ToSalesMain later adds item-level discount amounts onto the
    /// header record.
    /// </summary>
    public Decimal Amount
    {
      get
      {
        if (chk_cancelled || training)
        {
          return 0M;
        }
        else
        {
          return sub_ttl + other_svc_ttl;
        }
      }
    }

    /// <summary>
    /// Must be called before ToSalesMain for details to appear. Each list is stored by reference,
    /// and null lists would make the later foreach loops throw.
    /// </summary>
    public void AddDetails(List<MenuItem> menuItems, List<Tender> tenders, List<Surcharge> surcharges, List<Discount> discounts, Tax tax, PosConst.RefundType refundType, Rounding rounding, ServiceCharge serviceCharge)
    {
      _menuItems = menuItems;
      _tenders = tenders;
      _surcharges = surcharges;
      _discounts = discounts;
      _tax = tax;
      _rounding = rounding;
      _refundType = refundType;
      _serviceCharge = serviceCharge;
    }

    /// <summary>
    /// Returns the poll records for this check. The header record is always first; a cancelled
    /// check (checked before training, so it wins if both flags are set) or a training check
    /// returns just the header plus one "C" record. Otherwise refund and item records are added,
    /// sorted by SequenceNo, then the remaining record groups are appended unsorted in a fixed
    /// order.
    /// </summary>
    public List<Sales> ToSalesMain(int entityID)
    {
      _entityId = entityID;
      List<Sales> sales = new List<Sales>();
      // The header record carries Count and Amount; it is the single record with RecordType "H",
      // which the discount loop later finds to fold item discounts into its PollAmount.
      sales.Add(new Sales(long.MinValue, "H", chk_seq, @"Sales", entityID,
        RegisterId ?? 0,
        PollDate,
        Count,
        Amount,
        ClerkId ?? 0,
        ClerkName,
        string.Empty,
        0,
        0,
        string.Empty,
        0,
        (Int32)SalesServiceType,
        0,
        0M,
        string.Empty,
        DateTime.Now,
        string.Empty,
        chk_num,
        0,
        string.Empty,
        long.MinValue,
        BusinessDay));
      // Cancelled records carry count 0 but the raw sub_ttl, and the early return skips all
      // detail, tender, tax and speed-of-service records.
      if (chk_cancelled)
      {
        sales.Add(new Sales(long.MinValue, 
          "C",
          chk_seq,
          @"Cancelled",
          entityID,
          RegisterId ?? 0,
          PollDate,
          0,
          sub_ttl,
          ClerkId ?? 0,
          ClerkName,
          string.Empty,
          0,
          0,
          string.Empty,
          0,
          (Int32)SalesServiceType,
          0,
          0M,
          string.Empty,
          DateTime.Now,
          @"Cancelled",
          chk_num,
          0,
          string.Empty,
          long.MinValue,
          BusinessDay));

        return sales;
      }
      else if (training)
      {
        // Same shape as the cancelled record, labelled Training, and likewise ends the conversion.
        sales.Add(new Sales(long.MinValue,
          "C",
          chk_seq,
          @"Training",
          entityID,
          RegisterId ?? 0,
          PollDate,
          0,
          sub_ttl,
          ClerkId ?? 0,
          ClerkName,
          string.Empty,
          0,
          0,
          string.Empty,
          0,
          (Int32)SalesServiceType,
          0,
          0M,
          string.Empty,
          DateTime.Now,
          @"Training",
          chk_num,
          0,
          string.Empty,
          long.MinValue,
          BusinessDay));

        return sales;
      }

      // Adds the refund record, if any, before item records so it takes part in the sort below.
      AddRefund(entityID, sales);

      foreach (MenuItem menuItem in _menuItems)
      {
        // The two info entries are matched by upper-cased name plus number and never produce item
        // records; their remarks are used only for the staff-amenity record below.
        if (menuItem.Name.ToUpper() == "NEW NAME INFO" && menuItem.Number == 709) { continue; }
        if (menuItem.Name.ToUpper() == "NEW I/C INFO" && menuItem.Number == 710) { continue; }

        sales.AddRange(menuItem.ToSalesMain(this));
        // A voided item writes its normal item records and, in addition, the records of a
        // MenuItemVoid built from the item's Info.
        if (menuItem.Voided)
        {
          var mivoid = new MenuItemVoid(menuItem.Info);
          sales.AddRange(mivoid.ToSalesMain(this));
        }
      }

      // Here names are compared as written, with no upper-casing. Only when both info entries are
      // present is one "C" record added, carrying the name entry's Remarks1 as text and the other
      // entry's Remarks1 as a number. FirstOrDefault cannot return null because Any has just
      // matched the same condition.
      if (_menuItems.Any(x => x.Name == "NEW NAME INFO" && x.Number == 709))
      {
        if (_menuItems.Any(x => x.Name == "NEW I/C INFO" && x.Number == 710))
        {            
          string newICInfo = _menuItems.FirstOrDefault(x => x.Name == "NEW NAME INFO" && x.Number == 709).Remarks1;
          long newICInfoNum = 0;
          // TryParse leaves newICInfoNum at 0 when Remarks1 is not a whole number.
          long.TryParse(_menuItems.FirstOrDefault(x => x.Name == "NEW I/C INFO" && x.Number == 710).Remarks1, out newICInfoNum);

          sales.Add(new Sales(long.MinValue, 
            "C",
            chk_seq,
            "Staff Amenity".ToUpper(),
            entityID,
            RegisterId ?? 0,
            PollDate,
            0,
            sub_ttl,
            ClerkId ?? 0,
            ClerkName,
            string.Empty,
            0,
            newICInfoNum,
            newICInfo,
            0,
            (Int32)SalesServiceType,
            0,
            0M,
            string.Empty,
            DateTime.Now,
            "Staff Amenity",
            chk_num,
            0,
            string.Empty,
            long.MinValue,
            BusinessDay));
        }        
      }

      // Sorts everything added so far by SequenceNo; OrderBy keeps equal keys in their original
      // order. Records added after this line are not sorted.
      sales = sales.OrderBy(x => x.SequenceNo).ToList();
      // Covers record uses cov_cnt as its count and zero amount.
      sales.Add(new Sales(long.MinValue, 
        "F", 
        chk_seq, 
        @"Covers", 
        entityID,
        RegisterId ?? 0,
        PollDate,
        cov_cnt,
        0,
        ClerkId ?? 0,
        ClerkName,
        string.Empty,
        0,
        0,
        string.Empty,
        0,
        (Int32)SalesServiceType,
        0,
        0M,
        string.Empty,
        DateTime.Now,
        @"Covers",
        chk_num,
        0,
        string.Empty,
        long.MinValue,
        BusinessDay));
      foreach (Surcharge surcharge in _surcharges)
      {
        sales.AddRange(surcharge.ToSalesMain(this));
      }
      // Discount records are collected first and added one at a time so that each can find its
      // parent among the records already in the list.
      List<Sales> sDiscounts = new List<Sales>();
      foreach (Discount discount in _discounts)
      {
        sDiscounts.AddRange(discount.ToSalesMain(this));
      }
      foreach (Sales dis in sDiscounts)
      {
        sales.Add(dis);
        // A positive ParentId links the discount to the record whose SequenceNo matches. The
        // parent's ItemDiscount is overwritten, not summed, so with two discounts on one parent
        // only the last shows there, while the header's PollAmount gains both. Example: header
        // 100, discount PollAmount -10 gives a header of 90.
        if (dis.ParentId > 0)
        {
          Sales parent = sales.FirstOrDefault(x => x.SequenceNo == dis.ParentId);
          if (parent != null)
          {
            parent.ItemDiscount = dis.PollAmount;
            sales.First(x => x.RecordType == "H").PollAmount += dis.PollAmount;
          }
        }
      }
      // Tender records follow the discounts, then tax and rounding when attached; the service
      // charge is written only when attached with an amount above zero.
      foreach (Tender tender in _tenders)
      {
        sales.AddRange(tender.ToSalesMain(this));
      }
      if (_tax != null) sales.AddRange(_tax.ToSalesMain());
      if (_rounding != null) sales.AddRange(_rounding.ToSalesMain());
      if (_serviceCharge != null && _serviceCharge.Amount > 0) sales.AddRange(_serviceCharge.ToSalesMain());

      // Speed-of-service records are optional. Any exception is logged with the check sequence and
      // swallowed, and records already added before the failure stay in the list.
      try
      {
        AddSpeedOfService(entityID, ref sales);
      }
      catch (Exception)
      {
        MxLogger.LogError(MxLogger.LogCategory.AppFramework, "ObrerixPos.AddSpeedOfService error : SOS record invalid. Check sequence : {0}", chk_seq);
      }

      return sales;
    }
    /// <summary>
    /// Adds one "F" Refunds record for a negative subtotal, with count 1 and the positive amount,
    /// e.g. sub_ttl -25.50 gives 25.50, and the refund type name as text.
    /// </summary>
    private void AddRefund(int entityID, List<Sales> sales)
    {
      if (IsRefund)
      {
        sales.Add(new Sales(long.MinValue, 
          "F", 
          chk_seq, 
          @"Refunds", 
          entityID,
          RegisterId ?? 0,
          PollDate,
          1,
          Math.Abs(sub_ttl),
          ClerkId ?? 0,
          ClerkName,
          string.Empty,
          0,
          0,
          _refundType.ToString(),
          0,
          (Int32)SalesServiceType,
          0,
          0M,
          string.Empty,
          DateTime.Now,
          @"Refunds",
          chk_num,
          0,
          string.Empty,
          long.MinValue,
          BusinessDay));
      }
    }
    /// <summary>
    /// Always adds the first-key record stamped with the open time. SubTotal, CheckClosed and
    /// DrawerClosed records are added only when their times are set, i.e. differ from
    /// DATETIME_NULL, and carry the elapsed seconds since opening as their amount.
    /// </summary>
    private void AddSpeedOfService(int entityID, ref List<Sales> sales)
    {
      sales.Add(new Sales(long.MinValue, 
        "S", 
        chk_seq, 
        @"first-key", 
        entityID,
        RegisterId ?? 0,
          PollDate,
          1,
          0.0M,
          ClerkId ?? 0,
          ClerkName,
          string.Empty,
          0,
          0,
          chk_open_date_time.ToString("yyyy-MM-dd HH:mm:ss"),
          0,
          (Int32)SalesServiceType,
          0,
          0M,
          string.Empty,
          DateTime.Now,
          @"first-key",
          chk_num,
          0,
          string.Empty,
          long.MinValue,
          BusinessDay));
      // Example: opened 12:00:00, subtotalled 12:02:15 gives an amount of 135 seconds.
      if (subttl_date_time != MxConstants.DATETIME_NULL)
      {
        sales.Add(new Sales(long.MinValue, 
          "S", 
          chk_seq, 
          @"SubTotal",
          entityID,
          RegisterId ?? 0,
          PollDate,
          1,
          (decimal)(subttl_date_time - chk_open_date_time).TotalSeconds,
          ClerkId ?? 0,
          ClerkName,
          string.Empty,
          0,
          0,
          subttl_date_time.ToString("yyyy-MM-dd HH:mm:ss"),
          0,
          (Int32)SalesServiceType,
          0,
          0M,
          string.Empty,
          DateTime.Now,
          @"SubTotal",
          chk_num,
          0,
          string.Empty,
          long.MinValue,
          BusinessDay));
      }
      // A closed time also produces the DrawerClosed record; an open check produces neither.
      if (chk_clsd_date_time != MxConstants.DATETIME_NULL)
      {
        sales.Add(new Sales(long.MinValue, 
          "S", 
          chk_seq, 
          @"CheckClosed",
          entityID,
          RegisterId ?? 0,
          PollDate,
          1,
          (decimal)(chk_clsd_date_time - chk_open_date_time).TotalSeconds,
          ClerkId ?? 0,
          ClerkName,
          string.Empty,
          0,
          0,
          chk_clsd_date_time.ToString("yyyy-MM-dd HH:mm:ss"),
          0,
          (Int32)SalesServiceType,
          0,
          0M,
          string.Empty,
          DateTime.Now,
          @"CheckClosed",
          chk_num,
          0,
          string.Empty,
          long.MinValue,
          BusinessDay));
        // A null drawer_time counts as 0. Example: opened 12:00:00, closed 12:05:30, drawer_time
        // 20 gives CheckClosed 330, DrawerClosed 350 and a drawer time of 12:05:50.
        DateTime drawerClosed = chk_clsd_date_time.AddSeconds(drawer_time ?? 0);
        sales.Add(new Sales(long.MinValue, 
          "S", 
          chk_seq, 
          @"DrawerClosed", 
          entityID,
          RegisterId ?? 0,
          PollDate,
          1,
          (decimal)((chk_clsd_date_time - chk_open_date_time).TotalSeconds + (drawer_time ?? 0)),
          ClerkId ?? 0,
          ClerkName,
          string.Empty,
          0,
          0,
        drawerClosed.ToString("yyyy-MM-dd HH:mm:ss"),
          0,
          (Int32)SalesServiceType,
          0,
          0M,
          string.Empty,
          DateTime.Now,
          @"DrawerClosed",
          chk_num,
          0,
          string.Empty,
          long.MinValue,
          BusinessDay));
      }
    }

    #region Properties
    /// <summary>
    /// Each property below follows the same pattern: it assigns only when the value differs, raises
    /// OnPropertyChanged with the property name, and clears the Items cache.
    /// </summary>
    public virtual int chk_seq
    {
      get { return _chk_seq; }
      set
      {
        if (this._chk_seq != value)
        {
          _chk_seq = value;
          OnPropertyChanged("chk_seq");
          _items = null;
        }

      }
    }

    public virtual int chk_num
    {
      get { return _chk_num; }
      set
      {
        if (this._chk_num != value)
        {
          _chk_num = value;
          OnPropertyChanged("chk_num");
          _items = null;
        }

      }
    }

    public virtual int emp_seq
    {
      get { return _emp_seq; }
      set
      {
        if (this._emp_seq != value)
        {
          _emp_seq = value;
          OnPropertyChanged("emp_seq");
          _items = null;
        }

      }
    }

    public virtual int trans_type_seq
    {
      get { return _trans_type_seq; }
      set
      {
        if (this._trans_type_seq != value)
        {
          _trans_type_seq = value;
          OnPropertyChanged("trans_type_seq");
          _items = null;
        }

      }
    }

    public virtual string chk_open
    {
      get { return _chk_open; }
      set
      {
        if (this._chk_open != value)
        {
          _chk_open = value;
          OnPropertyChanged("chk_open");
          _items = null;
        }

      }
    }

    public virtual int rvc_seq
    {
      get { return _rvc_seq; }
      set
      {
        if (this._rvc_seq != value)
        {
          _rvc_seq = value;
          OnPropertyChanged("rvc_seq");
          _items = null;
        }

      }
    }

    public virtual int cov_cnt
    {
      get { return _cov_cnt; }
      set
      {
        if (this._cov_cnt != value)
        {
          _cov_cnt = value;
          OnPropertyChanged("cov_cnt");
          _items = null;
        }

      }
    }

    public virtual DateTime chk_open_date_time
    {
      get { return _chk_open_date_time; }
      set
      {
        if (this._chk_open_date_time != value)
        {
          _chk_open_date_time = value;
          OnPropertyChanged("chk_open_date_time");
          _items = null;
        }

      }
    }

    public virtual DateTime chk_clsd_date_time
    {
      get { return _chk_clsd_date_time; }
      set
      {
        if (this._chk_clsd_date_time != value)
        {
          _chk_clsd_date_time = value;
          OnPropertyChanged("chk_clsd_date_time");
          _items = null;
        }

      }
    }

    public virtual int pc_seq
    {
      get { return _pc_seq; }
      set
      {
        if (this._pc_seq != value)
        {
          _pc_seq = value;
          OnPropertyChanged("pc_seq");
          _items = null;
        }

      }
    }

    public virtual bool chk_cancelled
    {
      get { return _chk_cancelled; }
      set
      {
        if (this._chk_cancelled != value)
        {
          _chk_cancelled = value;
          OnPropertyChanged("chk_cancelled");
          _items = null;
        }

      }
    }

    public virtual bool chk_edited
    {
      get { return _chk_edited; }
      set
      {
        if (this._chk_edited != value)
        {
          _chk_edited = value;
          OnPropertyChanged("chk_edited");
          _items = null;
        }

      }
    }

    public virtual bool training
    {
      get { return _training; }
      set
      {
        if (this._training != value)
        {
          _training = value;
          OnPropertyChanged("training");
          _items = null;
        }

      }
    }

    public virtual bool xfer_chk_num
    {
      get { return _xfer_chk_num; }
      set
      {
        if (this._xfer_chk_num != value)
        {
          _xfer_chk_num = value;
          OnPropertyChanged("xfer_chk_num");
          _items = null;
        }

      }
    }

    /// <summary>
    /// Drives IsRefund, Amount and the cancelled, training and refund record amounts.
    /// </summary>
    public virtual decimal sub_ttl
    {
      get { return _sub_ttl; }
      set
      {
        if (this._sub_ttl != value)
        {
          _sub_ttl = value;
          OnPropertyChanged("sub_ttl");
          _items = null;
        }

      }
    }

    public virtual decimal other_svc_ttl
    {
      get { return _other_svc_ttl; }
      set
      {
        if (this._other_svc_ttl != value)
        {
          _other_svc_ttl = value;
          OnPropertyChanged("other_svc_ttl");
          _items = null;
        }

      }
    }

    public virtual decimal tax_ttl
    {
      get { return _tax_ttl; }
      set
      {
        if (this._tax_ttl != value)
        {
          _tax_ttl = value;
          OnPropertyChanged("tax_ttl");
          _items = null;
        }

      }
    }

    public virtual decimal pymnt_ttl
    {
      get { return _pymnt_ttl; }
      set
      {
        if (this._pymnt_ttl != value)
        {
          _pymnt_ttl = value;
          OnPropertyChanged("pymnt_ttl");
          _items = null;
        }

      }
    }

    public virtual string emplname
    {
      get { return _emplname; }
      set
      {
        if (this._emplname != value)
        {
          _emplname = value;
          OnPropertyChanged("emplname");
          _items = null;
        }

      }
    }

    public virtual string ServiceType
    {
      get { return _serviceType; }
      set
      {
        if (this._serviceType != value)
        {
          _serviceType = value;
          OnPropertyChanged("ServiceType");
          _items = null;
        }

      }
    }

    public virtual int? RegisterId
    {
      get { return _registerId; }
      set
      {
        if (this._registerId != value)
        {

          _registerId = value;
          OnPropertyChanged("RegisterId");
          _items = null;

        }
      }
    }

    public virtual int? RVCNum
    {
      get { return _rVCNum; }
      set
      {
        if (this._rVCNum != value)
        {

          _rVCNum = value;
          OnPropertyChanged("RVCNum");
          _items = null;

        }
      }
    }

    public virtual int? ClerkId
    {
      get { return _clerkId; }
      set
      {
        if (this._clerkId != value)
        {

          _clerkId = value;
          OnPropertyChanged("ClerkId");
          _items = null;

        }
      }
    }

    public virtual DateTime BusinessDay
    {
      get { return _businessDay; }
      set
      {
        if (this._businessDay != value)
        {

          _businessDay = value;
          OnPropertyChanged("BusinessDay");
          _items = null;

        }
      }
    }




    /// <summary>
    /// Read only by Count, and only when the overring-only refund switch is on.
    /// </summary>
    public virtual bool IsOverringCheck
    {
      get { return _isOverringCheck; }
      set
      {
        if (this._isOverringCheck != value)
        {
          _isOverringCheck = value;
          OnPropertyChanged("IsOverringCheck");
          _items = null;
        }
      }
    }

    /// <summary>
    /// DATETIME_NULL means no subtotal time, and the SubTotal speed-of-service record is then
    /// skipped.
    /// </summary>
    public virtual DateTime subttl_date_time
    {
      get { return _subttl_date_time; }
      set { if (this._subttl_date_time != value) { _subttl_date_time = value; OnPropertyChanged("subttl_date_time"); _items = null; } }
    }

    /// <summary>
    /// Seconds added to the close time for the DrawerClosed record; null is treated as zero.
    /// </summary>
    public virtual int? drawer_time
    {
      get { return _drawer_time; }
      set
      {
        if (this._drawer_time != value)
        {
          _drawer_time = value;
          OnPropertyChanged("drawer_time");
          _items = null;
        }
      }
    }
    #endregion

    #region Constructors
    /// <summary>
    /// Default Constructor
    /// </summary>
    public Check()
    {

    }

    /// <summary>
    /// Assigns the backing fields directly, so no change notifications are raised and the Items
    /// cache stays empty.
    /// </summary>
    public Check(
      Int32 chk_seq,
      Int32 chk_num,
      Int32 emp_seq,
      Int32 trans_type_seq,
      String chk_open,
      Int32 rvc_seq,
      Int32 cov_cnt,
      DateTime chk_open_date_time,
      DateTime chk_clsd_date_time,
      Int32 pc_seq,
      Boolean chk_cancelled,
      Boolean chk_edited,
      Boolean training,
      Boolean xfer_chk_num,
      Decimal sub_ttl,
      Decimal other_svc_ttl,
      Decimal tax_ttl,
      Decimal pymnt_ttl,
      String emplname,
      String serviceType,
      Int32? registerId,
      Int32? rVCNum,
      Int32? clerkId,
      DateTime businessDay,
      bool isOverringCheck,
      DateTime subttl_date_time,
      int? drawer_time
      )
    {
      _chk_seq = chk_seq;
      _chk_num = chk_num;
      _emp_seq = emp_seq;
      _trans_type_seq = trans_type_seq;
      _chk_open = chk_open;
      _rvc_seq = rvc_seq;
      _cov_cnt = cov_cnt;
      _chk_open_date_time = chk_open_date_time;
      _chk_clsd_date_time = chk_clsd_date_time;
      _pc_seq = pc_seq;
      _chk_cancelled = chk_cancelled;
      _chk_edited = chk_edited;
      _training = training;
      _xfer_chk_num = xfer_chk_num;
      _sub_ttl = sub_ttl;
      _other_svc_ttl = other_svc_ttl;
      _tax_ttl = tax_ttl;
      _pymnt_ttl = pymnt_ttl;
      _emplname = emplname;
      _serviceType = serviceType;

      _registerId = registerId;
      _rVCNum = rVCNum;
      _clerkId = clerkId;
      _businessDay = businessDay;
      _isOverringCheck = isOverringCheck;
      _subttl_date_time = subttl_date_time;
      _drawer_time = drawer_time;
    }

    /// <summary>
    /// Conversion Constructor - Construct and initialize the Entity from an IDataReader
    /// </summary>
    /// <param name="reader">Instance of IDataReader</param>
    /// <param name="closeAfterRead">if true, close after read</param>
    public Check(IDataReader reader, Boolean closeAfterRead)
    {
      // Each column has its fallback passed to the helper: Int32.MinValue for integers, null for
      // strings and nullable ints, DATETIME_NULL for dates, false for flags and Decimal.MinValue
      // for amounts. A sub_ttl that takes its fallback is negative, so the check then counts as a
      // refund.
      _chk_seq = DataHelper.TryGetValueFromReader<Int32>(reader, "chk_seq", Int32.MinValue);
      _chk_num = DataHelper.TryGetValueFromReader<Int32>(reader, "chk_num", Int32.MinValue);
      _emp_seq = DataHelper.TryGetValueFromReader<Int32>(reader, "emp_seq", Int32.MinValue);
      _trans_type_seq = DataHelper.TryGetValueFromReader<Int32>(reader, "trans_type_seq", Int32.MinValue);
      _chk_open = DataHelper.TryGetValueFromReader<String>(reader, "chk_open", null);
      _rvc_seq = DataHelper.TryGetValueFromReader<Int32>(reader, "rvc_seq", Int32.MinValue);
      _cov_cnt = DataHelper.TryGetValueFromReader<Int32>(reader, "cov_cnt", Int32.MinValue);
      _chk_open_date_time = DataHelper.TryGetValueFromReader<DateTime>(reader, "chk_open_date_time", MxConstants.DATETIME_NULL);
      _chk_clsd_date_time = DataHelper.TryGetValueFromReader<DateTime>(reader, "chk_clsd_date_time", MxConstants.DATETIME_NULL);
      _pc_seq = DataHelper.TryGetValueFromReader<Int32>(reader, "pc_seq", Int32.MinValue);
      _chk_cancelled = DataHelper.TryGetValueFromReader<Boolean>(reader, "chk_cancelled", false);
      _chk_edited = DataHelper.TryGetValueFromReader<Boolean>(reader, "chk_edited", false);
      _training = DataHelper.TryGetValueFromReader<Boolean>(reader, "training", false);
      _xfer_chk_num = DataHelper.TryGetValueFromReader<Boolean>(reader, "xfer_chk_num", false);
      _sub_ttl = DataHelper.TryGetValueFromReader<Decimal>(reader, "sub_ttl", Decimal.MinValue);
      _other_svc_ttl = DataHelper.TryGetValueFromReader<Decimal>(reader, "other_svc_ttl", Decimal.MinValue);
      _tax_ttl = DataHelper.TryGetValueFromReader<Decimal>(reader, "tax_ttl", Decimal.MinValue);
      _pymnt_ttl = DataHelper.TryGetValueFromReader<Decimal>(reader, "pymnt_ttl", Decimal.MinValue);
      _emplname = DataHelper.TryGetValueFromReader<String>(reader, "emplname", null);
      _serviceType = DataHelper.TryGetValueFromReader<String>(reader, "ServiceType", null);
      _registerId = DataHelper.TryGetValueFromReader<Int32?>(reader, "RegisterId", null);
      _rVCNum = DataHelper.TryGetValueFromReader<Int32?>(reader, "RVCNum", null);
      _clerkId = DataHelper.TryGetValueFromReader<Int32?>(reader, "ClerkId", null);
      _businessDay = DataHelper.TryGetValueFromReader<DateTime>(reader, "BusinessDay", MxConstants.DATETIME_NULL);
      _isOverringCheck = DataHelper.TryGetValueFromReader<Boolean>(reader, "IsOverringCheck", false);
      _subttl_date_time = DataHelper.TryGetValueFromReader<DateTime>(reader, "subttl_date_time", MxConstants.DATETIME_NULL);
      _drawer_time = DataHelper.TryGetValueFromReader<int?>(reader, "drawer_time", null);
      // The reader is closed only when the caller asks for it; the one-argument constructor passes
      // true.
      if (closeAfterRead) { reader.Close(); }
    }

    /// <summary>
    /// Convenience Constructor - Construct and initialize the Entity from an IDataReader with closeAfterRead default to true
    /// </summary>
    /// <param name="reader">Instance of IDataReader</param>
    public Check(IDataReader reader)
      : this(reader, true)
    {
    }

    /// <summary>
    /// Convenience Constructor - Construct and initialize the Entity from a Dictionary
    /// </summary>
    /// <param name="dictionary"></param>
    public Check(IDictionary dictionary)
    {
      // Uses the same keys and fallback values as the reader constructor, so both sources give the
      // same result for the same data.
      _chk_seq = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "chk_seq", Int32.MinValue);
      _chk_num = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "chk_num", Int32.MinValue);
      _emp_seq = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "emp_seq", Int32.MinValue);
      _trans_type_seq = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "trans_type_seq", Int32.MinValue);
      _chk_open = DataHelper.TryGetValueFromDictionary<String>(dictionary, "chk_open", null);
      _rvc_seq = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "rvc_seq", Int32.MinValue);
      _cov_cnt = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "cov_cnt", Int32.MinValue);
      _chk_open_date_time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "chk_open_date_time", MxConstants.DATETIME_NULL);
      _chk_clsd_date_time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "chk_clsd_date_time", MxConstants.DATETIME_NULL);
      _pc_seq = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "pc_seq", Int32.MinValue);
      _chk_cancelled = DataHelper.TryGetValueFromDictionary<Boolean>(dictionary, "chk_cancelled", false);
      _chk_edited = DataHelper.TryGetValueFromDictionary<Boolean>(dictionary, "chk_edited", false);
      _training = DataHelper.TryGetValueFromDictionary<Boolean>(dictionary, "training", false);
      _xfer_chk_num = DataHelper.TryGetValueFromDictionary<Boolean>(dictionary, "xfer_chk_num", false);
      _sub_ttl = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "sub_ttl", Decimal.MinValue);
      _other_svc_ttl = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "other_svc_ttl", Decimal.MinValue);
      _tax_ttl = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "tax_ttl", Decimal.MinValue);
      _pymnt_ttl = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "pymnt_ttl", Decimal.MinValue);
      _emplname = DataHelper.TryGetValueFromDictionary<String>(dictionary, "emplname", null);
      _serviceType = DataHelper.TryGetValueFromDictionary<String>(dictionary, "ServiceType", null);
      _registerId = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "RegisterId", null);
      _rVCNum = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "RVCNum", null);
      _clerkId = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "ClerkId", null);
      _businessDay = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "BusinessDay", MxConstants.DATETIME_NULL);
      _isOverringCheck = DataHelper.TryGetValueFromDictionary<Boolean>(dictionary, "IsOverringCheck", false);
      _subttl_date_time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "subttl_date_time", MxConstants.DATETIME_NULL);
      _drawer_time = DataHelper.TryGetValueFromDictionary<int?>(dictionary, "drawer_time", null);
    }
    #endregion

    #region Query Helpers

    /// <summary>
    /// Provides a Dictionary interface for the Entity.
    /// </summary>
    [XmlIgnore]
    public override Dictionary<String, Object> Items
    {
      // Built on first read from the backing fields, in the same key order as PropertyInformation,
      // and reused until a setter changes a value; null values such as chk_open or RegisterId are
      // stored as null entries.
      get
      {
        if (_items == null)
        {
          _items = new Dictionary<string, Object>();
          _items.Add("chk_seq", _chk_seq);
          _items.Add("chk_num", _chk_num);
          _items.Add("emp_seq", _emp_seq);
          _items.Add("trans_type_seq", _trans_type_seq);
          _items.Add("chk_open", _chk_open);
          _items.Add("rvc_seq", _rvc_seq);
          _items.Add("cov_cnt", _cov_cnt);
          _items.Add("chk_open_date_time", _chk_open_date_time);
          _items.Add("chk_clsd_date_time", _chk_clsd_date_time);
          _items.Add("pc_seq", _pc_seq);
          _items.Add("chk_cancelled", _chk_cancelled);
          _items.Add("chk_edited", _chk_edited);
          _items.Add("training", _training);
          _items.Add("xfer_chk_num", _xfer_chk_num);
          _items.Add("sub_ttl", _sub_ttl);
          _items.Add("other_svc_ttl", _other_svc_ttl);
          _items.Add("tax_ttl", _tax_ttl);
          _items.Add("pymnt_ttl", _pymnt_ttl);
          _items.Add("emplname", _emplname);
          _items.Add("ServiceType", _serviceType);
          _items.Add("RegisterId", _registerId);
          _items.Add("RVCNum", _rVCNum);
          _items.Add("ClerkId", _clerkId);
          _items.Add("BusinessDay", _businessDay);
          _items.Add("IsOverringCheck", _isOverringCheck);
          _items.Add("subttl_date_time", _subttl_date_time);
          _items.Add("drawer_time", _drawer_time);
        }
        return _items;
      }
    }

    /// <summary>
    /// Single shared instance behind Empty, created on first access.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private static Check _empty = null;

    /// <summary>
    /// Every caller receives the same object, so a change made through Empty is seen by all later
    /// users. It is filled through the setters with the same fallback values the reader constructor
    /// uses.
    /// </summary>
    public static Check Empty
    {
      get
      {
        if (_empty == null)
        {
          _empty = new Check();
          _empty.chk_seq = Int32.MinValue;
          _empty.chk_num = Int32.MinValue;
          _empty.emp_seq = Int32.MinValue;
          _empty.trans_type_seq = Int32.MinValue;
          _empty.chk_open = null;
          _empty.rvc_seq = Int32.MinValue;
          _empty.cov_cnt = Int32.MinValue;
          _empty.chk_open_date_time = MxConstants.DATETIME_NULL;
          _empty.chk_clsd_date_time = MxConstants.DATETIME_NULL;
          _empty.pc_seq = Int32.MinValue;
          _empty.chk_cancelled = false;
          _empty.chk_edited = false;
          _empty.training = false;
          _empty.xfer_chk_num = false;
          _empty.sub_ttl = Decimal.MinValue;
          _empty.other_svc_ttl = Decimal.MinValue;
          _empty.tax_ttl = Decimal.MinValue;
          _empty.pymnt_ttl = Decimal.MinValue;
          _empty.emplname = null;
          _empty.ServiceType = null;
          _empty.RegisterId = null;
          _empty.RVCNum = null;
          _empty.ClerkId = null;
          _empty.BusinessDay = MxConstants.DATETIME_NULL;
          _empty.IsOverringCheck = false;
          _empty.subttl_date_time = MxConstants.DATETIME_NULL;
          _empty.drawer_time = null;
        }
        return _empty;
      }
    }

    /// <summary>
    /// Describe the properties of the Check object
    /// </summary>
    /// <returns></returns>
    public static PropertyInfoCollection PropertyInformation()
    {
      // Setup PropertyInformation
      PropertyInfoCollection pic = new PropertyInfoCollection();

      // Lists the 27 persisted properties by name, in the same order as Items. GetProperty returns
      // null for a name that no longer exists, so a renamed property must be renamed here too.
      Type thisType = typeof(Check);

      pic.Add(thisType.GetProperty("chk_seq"));
      pic.Add(thisType.GetProperty("chk_num"));
      pic.Add(thisType.GetProperty("emp_seq"));
      pic.Add(thisType.GetProperty("trans_type_seq"));
      pic.Add(thisType.GetProperty("chk_open"));
      pic.Add(thisType.GetProperty("rvc_seq"));
      pic.Add(thisType.GetProperty("cov_cnt"));
      pic.Add(thisType.GetProperty("chk_open_date_time"));
      pic.Add(thisType.GetProperty("chk_clsd_date_time"));
      pic.Add(thisType.GetProperty("pc_seq"));
      pic.Add(thisType.GetProperty("chk_cancelled"));
      pic.Add(thisType.GetProperty("chk_edited"));
      pic.Add(thisType.GetProperty("training"));
      pic.Add(thisType.GetProperty("xfer_chk_num"));
      pic.Add(thisType.GetProperty("sub_ttl"));
      pic.Add(thisType.GetProperty("other_svc_ttl"));
      pic.Add(thisType.GetProperty("tax_ttl"));
      pic.Add(thisType.GetProperty("pymnt_ttl"));
      pic.Add(thisType.GetProperty("emplname"));
      pic.Add(thisType.GetProperty("ServiceType"));
      pic.Add(thisType.GetProperty("RegisterId"));
      pic.Add(thisType.GetProperty("RVCNum"));
      pic.Add(thisType.GetProperty("ClerkId"));
      pic.Add(thisType.GetProperty("BusinessDay"));
      pic.Add(thisType.GetProperty("IsOverringCheck"));
      pic.Add(thisType.GetProperty("subttl_date_time"));
      pic.Add(thisType.GetProperty("drawer_time"));
      return pic;
    }

    /// <summary>
    /// Describe the properties of the database
    /// </summary>
    /// <returns></returns>
    public static PropertyInfoCollection ReaderPropertyInformation()
    {
      // Returns the same list, so reader columns are expected to carry the same names as the
      // properties.
      return PropertyInformation();
    }
    #endregion

  }
  #endregion
}
