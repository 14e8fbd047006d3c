/*
 * Turns one parsed Retalix receipt record into a ticket receipt line and files it into the
 * translated data under a matching key. The record constructor reads fields 4 to 8. The setters
 * raise change notifications and clear the cached Items map. Items, the dictionary constructor and
 * PropertyInformation all use the same property names in the same order, so a dictionary built
 * from Items can be read back into a new line.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.Collections;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.Common.Data;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
namespace Brinofen.POS.Retalix.BusinessObjects
{
	[Serializable]
	public class TicketReceiptLine : RetalixLineBase
	{
		#region Private variables

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _posID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tillNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _billNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _posBatchID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _amount;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static TicketReceiptLine _empty;
		/// <summary>
		/// Lazily built name-to-value snapshot of the fields; any setter that changes a value sets
		/// it back to null.
		/// </summary>
		private Dictionary<String, Object> _items;
		#endregion // Private variables

        #region Record Handler

        /// <summary>
        /// A Record Handler invokes the constructor that performs the Data Translation 
        /// and also stores the information in the TranslatedData dictionary for later 
        /// persistence.
        /// </summary>
        /// <param name="data">Reference to the RetalixData dictionary</param>
        /// <param name="record">Reference to the <see cref="Brinofen.POS.Retalix.BusinessObjects.RetalixRecordInfo"/></param>
        /// <returns>bool signaling if the HandlerFunction should keep storing the current incoming record</returns>
        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            // The parsed line is used as its own lookup key, so the constructor must finish before
            // the ContainsKey check.
            TicketReceiptLine line = new TicketReceiptLine(record);
            if (data.TranslatedData.ContainsKey(line) == true)
            {
                // The line is appended only when a matching key already exists; otherwise nothing
                // is stored and false is returned.
                data.TranslatedData[line].Add(line);
                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region Parsing Constructor

        public TicketReceiptLine(RetalixRecordInfo record)
            : base(record)
        {
            #region Field List
            // Positions 4 to 8 are read in TicketReceiptLineIndex order; missing fields default to
            // 0 or 0m, not to the MinValue markers of Empty.
            record.GetFieldValue(4, out _posID, 0);
            record.GetFieldValue(5, out _tillNum, 0);
            record.GetFieldValue(6, out _billNum, 0);
            record.GetFieldValue(7, out _posBatchID, 0);
            record.GetFieldValue(8, out _amount, 0m);
            #endregion // Field List

            // This depends on TillNum having been read at position 5 just above; placed earlier it
            // would take the default 0.
            this._transactionID = this.TillNum;
        }

        #endregion

        #region Public Properties

        #region PosID property
        virtual public int PosID
		{
			get
			{
				return _posID;
			}
			set
			{
				// For these value types the test reduces to "new value differs", so repeating a
				// value raises no PropertyChanged and keeps the cache.
				if ((_posID != null || value != null) && (_posID == null || value == null || !_posID.Equals(value))) 
				{
 					_posID = value;
                    OnPropertyChanged("PosID");
					_items = null;
				}
			}
		}
		#endregion

		#region TillNum property
		virtual public int TillNum
		{
			get
			{
				return _tillNum;
			}
			set
			{
				if ((_tillNum != null || value != null) && (_tillNum == null || value == null || !_tillNum.Equals(value))) 
				{
 					_tillNum = value;
                    OnPropertyChanged("TillNum");
					_items = null;
				}
			}
		}
		#endregion

		#region BillNum property
		virtual public int BillNum
		{
			get
			{
				return _billNum;
			}
			set
			{
				if ((_billNum != null || value != null) && (_billNum == null || value == null || !_billNum.Equals(value))) 
				{
 					_billNum = value;
                    OnPropertyChanged("BillNum");
					_items = null;
				}
			}
		}
		#endregion

		#region PosBatchID property
		virtual public int PosBatchID
		{
			get
			{
				return _posBatchID;
			}
			set
			{
				if ((_posBatchID != null || value != null) && (_posBatchID == null || value == null || !_posBatchID.Equals(value))) 
				{
 					_posBatchID = value;
                    OnPropertyChanged("PosBatchID");
					_items = null;
				}
			}
		}
		#endregion

		#region Amount property
		virtual public decimal Amount
		{
			get
			{
				return _amount;
			}
			set
			{
				if ((_amount != null || value != null) && (_amount == null || value == null || !_amount.Equals(value))) 
				{
 					_amount = value;
                    OnPropertyChanged("Amount");
					_items = null;
				}
			}
		}
		#endregion

		#endregion

		#region Constructors

		public TicketReceiptLine()
		{
		}

		/// <summary>
		/// Direct field assignment raises no notifications and leaves _items null.
		/// </summary>
		public TicketReceiptLine(int posID, int tillNum, int billNum, int posBatchID, decimal amount)
		:this()
		{
			_posID = posID;
			_tillNum = tillNum;
			_billNum = billNum;
			_posBatchID = posBatchID;
			_amount = amount;
		}

		public TicketReceiptLine(IDictionary dictionary)
			:this()
		{
 			// The keys match Items, so an Items map can feed this constructor; absent keys give
 			// int.MinValue or decimal.MinValue, the same values Empty holds.
 			_posID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosID", int.MinValue);
			_tillNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TillNum", int.MinValue);
			_billNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "BillNum", int.MinValue);
			_posBatchID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosBatchID", int.MinValue);
			_amount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Amount", decimal.MinValue);
		}

		#endregion

		#region Properties

		#region Items property
		[XmlIgnore]
		public override Dictionary<String, Object> Items
		{
			get
			{
				// The map is rebuilt on the first read after construction or after any setter
				// changed a value.
				if(_items == null)
				{
					_items = new Dictionary<String, Object>();
					_items.Add("PosID", _posID);
					_items.Add("TillNum", _tillNum);
					_items.Add("BillNum", _billNum);
					_items.Add("PosBatchID", _posBatchID);
					_items.Add("Amount", _amount);				
				}
				return _items;
			}
		}
		#endregion

		#region Empty property
		public static TicketReceiptLine Empty
		{
			get
			{
				// Created once and shared by every caller; each assignment changes the field from
				// 0 to MinValue and so raises a PropertyChanged on the sentinel.
				if (_empty == null)
				{
					_empty = new TicketReceiptLine();
					_empty.PosID = int.MinValue;
					_empty.TillNum = int.MinValue;
					_empty.BillNum = int.MinValue;
					_empty.PosBatchID = int.MinValue;
					_empty.Amount = decimal.MinValue;
				}
				return _empty;
			}
		}
		#endregion

		#endregion

        #region PropertyCollection

        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection pic = new PropertyInfoCollection();
            Type type = typeof(TicketReceiptLine);
            // The names and order match Items; a renamed property would make GetProperty return
            // null here.
            pic.Add(type.GetProperty("PosID"));
            pic.Add(type.GetProperty("TillNum"));
            pic.Add(type.GetProperty("BillNum"));
            pic.Add(type.GetProperty("PosBatchID"));
            pic.Add(type.GetProperty("Amount"));
            return pic;
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }

        /// <summary>
        /// Record field positions, matching the indexes used by the parsing constructor.
        /// </summary>
        private enum TicketReceiptLineIndex
        {
            PosID = 4,
            TillNum = 5,
            BillNum = 6,
            PosBatchID = 7,
            Amount = 8
        }

        #endregion
    }
}
