/*
 * Order destination codes from 1000001 upward with gaps, each tagged by an EnumClassName label.
 * The underlying type is int, as no base is given.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    public enum DestinationType
    {
        [EnumClassName("EAT IN")]
        EATIN = 1000001,

        [EnumClassName("DRIVE THRU")]
        DRIVETHRU,

        [EnumClassName("CARRY OUT")]
        CARRYOUT,

        [EnumClassName("CATERING")]
        CATERING,

        /// <summary>
        /// The explicit 1000006 leaves 1000005 without a member, since CATERING above is 1000004.
        /// </summary>
        [EnumClassName("FULLSERVE")]
        FULLSERVE = 1000006,

        [EnumClassName("DRIVE THRU 2")]
        DRIVETHRU2 = 1000008,

        [EnumClassName("DRIVE THRU 3")]
        DRIVETHRU3,

        [EnumClassName("Alt Tax Jurisdiction")]
        AltTaxJurisdiction,

        /// <summary>
        /// PICKUP is 1000012, which leaves 1000011 unnamed after AltTaxJurisdiction at 1000010;
        /// DELIVERY follows at 1000013.
        /// </summary>
        [EnumClassName("PICKUP")]
        PICKUP = 1000012,

        [EnumClassName("DELIVERY")]
        DELIVERY,

        [EnumClassName("M-OUTSIDE")]
        MOUTSIDE = 1000015,

        [EnumClassName("M-DINEIN")]
        MDINEIN,

        [EnumClassName("M-CARRYOUT")]
        MCARRYOUT,

        [EnumClassName("MOBILE")]
        MOBILE,

        [EnumClassName("PIZZA DELIVERY")]
        PIZZADELIVERY = 1000020,

        /// <summary>
        /// OnDemand restarts at 1000024, and the members after it count up by one to MDriveThru at
        /// 1000033, so inserting a member in that run shifts every later value.
        /// </summary>
        [EnumClassName("On Demand")]
        OnDemand = 1000024,

        [EnumClassName("ADP")]
        ADP,

        [EnumClassName("On Demand 2")]
        OnDemand2,

        [EnumClassName("ADP 2")]
        ADP2,

        [EnumClassName("Custom 1")]
        Custom1,

        [EnumClassName("Custom 2")]
        Custom2,

        [EnumClassName("Custom 3")]
        Custom3,

        [EnumClassName("Custom 4")]
        Custom4,

        [EnumClassName("Custom 5")]
        Custom5,

        [EnumClassName("M-Drive-Thru")]
        MDriveThru,
    }
}
