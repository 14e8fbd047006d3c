/*
 * Maps fixed numeric codes for order destinations, discount kinds, cashier states and cancel
 * states to named members, each with an EnumClassName label holding its display text. The numbers
 * are set explicitly and skip values, so stored or compared codes depend on each exact number and
 * not on member order.
 */
using System;
using System.Xml.Schema;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.POS.Radiant.LiteSum;

namespace Brinofen.POS.Radiant
{
	#region Enum...
	/// <summary>
	/// Values run from 1000001 to 1000033 with gaps, such as 1000005, 1000007 and 1000011, so an
	/// int cast to this type may match no named member; Enum.IsDefined tells these cases apart.
	/// </summary>
	public enum DestinationType
	{
		[EnumClassName("EAT IN")]
		EATIN = 1000001,
		[EnumClassName("DRIVE THRU")]
		DRIVETHRU = 1000002,
		[EnumClassName("CARRY OUT")]
		CARRYOUT = 1000003,
		[EnumClassName("CATERING")]
		CATERING = 1000004,
		[EnumClassName("FULLSERVE")]
		FULLSERVE = 1000006,
		[EnumClassName("DRIVE THRU 2")]
		DRIVETHRU2 = 1000008,
		[EnumClassName("DRIVE THRU 3")]
		DRIVETHRU3 = 1000009,
		[EnumClassName("Alt Tax Jurisdiction")]
		AltTaxJurisdiction = 1000010,
		[EnumClassName("PICKUP")]
		PICKUP = 1000012,
		[EnumClassName("DELIVERY")]
		DELIVERY = 1000013,
		[EnumClassName("M-OUTSIDE")]
		MOUTSIDE = 1000015,
		[EnumClassName("M-DINEIN")]
		MDINEIN = 1000016,
		[EnumClassName("M-CARRYOUT")]
		MCARRYOUT = 1000017,
		[EnumClassName("MOBILE")]
		MOBILE = 1000018,
		[EnumClassName("PIZZA DELIVERY")]
		PIZZADELIVERY = 1000020,
		[EnumClassName("On Demand")]
		OnDemand = 1000024,
		[EnumClassName("ADP")]
		ADP = 1000025,
		[EnumClassName("On Demand 2")]
		OnDemand2 = 1000026,
		[EnumClassName("ADP 2")]
		ADP2 = 1000027,
		[EnumClassName("Custom 1")]
		Custom1 = 1000028,
		[EnumClassName("Custom 2")]
		Custom2 = 1000029,
		[EnumClassName("Custom 3")]
		Custom3 = 1000030,
		[EnumClassName("Custom 4")]
		Custom4 = 1000031,
		[EnumClassName("Custom 5")]
		Custom5 = 1000032,
		[EnumClassName("M-Drive-Thru")]
		MDriveThru = 1000033
	}

	public enum DiscountType
	{
		[EnumClassName("Employee")]
		Employee = 1000001,
		[EnumClassName("Open Dollar")]
		OpenDollar = 1000003,
		[EnumClassName("Open Percent")]
		OpenPercent = 1000004,
		[EnumClassName("Police")]
		Police = 1000005,
		[EnumClassName("Promo Free")]
		PromoFree = 1000007,
		[EnumClassName("Local Promotional Key #1")]
		LocalPromotionalKey1 = 1000008,
		/// <summary>
		/// Key #6 takes 1000009, between keys #1 and #2, so the numbers do not follow the key
		/// numbers in the labels; keep each value as written.
		/// </summary>
		[EnumClassName("Local Promotional Key #6")]
		LocalPromotionalKey6 = 1000009,
		[EnumClassName("Local Promotional Key #2")]
		LocalPromotionalKey2 = 1000010,
		[EnumClassName("Local Promotional Key #3")]
		LocalPromotionalKey3 = 1000011,
		[EnumClassName("Local Promotional Key #4")]
		LocalPromotionalKey4 = 1000012,
		[EnumClassName("Local Promotional Key #5")]
		LocalPromotionalKey5 = 1000013,
		[EnumClassName("Local Promotional Key #7")]
		LocalPromotionalKey7 = 1000014,
		[EnumClassName("Local Promotional Key #8")]
		LocalPromotionalKey8 = 1000015,
		[EnumClassName("Local Promotional Key #9")]
		LocalPromotionalKey9 = 1000016,
		[EnumClassName("Special Offer Card")]
		SpecialOfferCard = 1000018
	}

	/// <summary>
	/// Backed by short, holding 1 through 5; 0 has no named member.
	/// </summary>
	internal enum CashierStatusType : short
	{
		[EnumClassName("Open")]
		Open = 1,
		[EnumClassName("Signed In")]
		SignedIn = 2,
		[EnumClassName("Signed Out")]
		SignedOut = 3,
		[EnumClassName("Closed")]
		Closed = 4,
		[EnumClassName("Settled")]
		Settled = 5
	}

	/// <summary>
	/// The non-zero values are distinct powers of two, so an OR such as 2 | 8 = 10 still shows both
	/// parts.
	/// </summary>
	internal enum CancelStatus : short
	{
		[EnumClassName("Not Cancelled")]
		NotCancelled = 0,
		[EnumClassName("Cancelled Before Total")]
		CanceledBeforeTotal = 1,
		[EnumClassName("Cancelled After Total")]
		CancelledAfterTotal = 2,
		[EnumClassName("Cancelled After Tender")]
		CancelledAfterTender = 4,
		// cancel_status of a TLD detail line (RadiantTransactionRecords)
		[EnumClassName("Not Cancelled")]
		Normal = NotCancelled,
		/// <summary>
		/// Normal shares 0 with NotCancelled, so ToString on 0 may give either name; compare
		/// values. These last three members carry no EnumClassName label.
		/// </summary>
		OrderCancel = 8,
		RecallCancel = 16,
		Comp = 32
	}
	#endregion
}
