/*
 * Declares a payment record contract that carries a payment type, two groups of decimal tender
 * amounts and a sequence number, plus an enumeration of transaction kinds. Group 1 holds six
 * amount slots and group 2 holds nine, each readable and writable on its own.
 */
using System;
using Brinofen.Common.Collections;
using Brinofen.Common.Utils;
using Brinofen.POS.Breeze.Interfaces;
using RENVATEC.Utilities;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
	public interface IPaymentRecord
	{
		string PaymentType { get; set;}
		Decimal TenderGrp1Amt1 { get; set; }
		Decimal TenderGrp1Amt2 { get; set; }
		Decimal TenderGrp1Amt3 { get; set; }
		Decimal TenderGrp1Amt4 { get; set; }
		Decimal TenderGrp1Amt5 { get; set; }
		Decimal TenderGrp1Amt6 { get; set; }
		Decimal TenderGrp2Amt1 { get; set; }
		Decimal TenderGrp2Amt2 { get; set; }
		Decimal TenderGrp2Amt3 { get; set; }
		Decimal TenderGrp2Amt4 { get; set; }
		Decimal TenderGrp2Amt5 { get; set; }
		Decimal TenderGrp2Amt6 { get; set; }
		Decimal TenderGrp2Amt7 { get; set; }
		Decimal TenderGrp2Amt8 { get; set; }
		Decimal TenderGrp2Amt9 { get; set; }
		int SequenceNumber { get; set; }
	}

	/// <summary>
	/// Members have no explicit values, so they number from Sale = 0 through TenderOnly = 18;
	/// inserting or reordering a member renumbers every member after it.
	/// </summary>
	public enum MxDEMType
	{
		Sale
		, CashDrop
		, TankDip
		, FuelDelivery
		, FuelDetail
		, MeterReading
		, StartShift
		, EndShift
		, EndDay
		, PayIn
		, PayOut
		, NoSale
		,Voids
		,AccTendered
		,AccPayment
		,OpEnteredTotals
		, NewMeters
        , PumpTest
        , TenderOnly
	}
}
