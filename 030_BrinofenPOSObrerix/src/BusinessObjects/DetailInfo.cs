/*
 * Wraps one Detail line and exposes its fields under sales-oriented names. Subclasses set Type and
 * turn the line into Sales rows. The tax is the check total minus the report total, for example
 * 10.80 minus 10.00 gives 0.80 with ApplyTax 1, while equal totals give a tax of 0 and ApplyTax 0.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;

// ReSharper disable once CheckNamespace
namespace Brinofen.POS.Obrerix.BusinessObjects {
    public abstract class DetailInfo {
        private readonly Detail _info;

        public DetailTypeEnum Type;

        public DateTime PollDate => this._info.entrydate;
        public int DetailSequence => this._info.dtl_seq;
        public int CheckSequence => this._info.chk_seq;
        public int? ParentItemSequence => this._info.ds_parent_dtl_seq;
        public bool Voided => this._info.voided;

        public string Name => this._info.name;
        public int Number => this._info.number;

        public int Count => this._info.chk_cnt;
        public decimal Amount => this._info.rpt_ttl;

        public decimal DetailTax => this._info.chk_ttl - this._info.rpt_ttl;
        public int ApplyTax => this._info.chk_ttl == this._info.rpt_ttl ? 0 : 1;

        protected DetailInfo(Detail info) {
            this._info = info;
        }

        public Detail Info => this._info;

        public abstract List<Sales> ToSalesMain(Check checkInfo);

        public string Remarks1 => this._info.remarks1;
    }
}
