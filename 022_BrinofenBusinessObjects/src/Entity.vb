Option Strict On

Imports System.Collections.Generic
Imports System.Data
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities
Imports System.Diagnostics

''' <summary>
''' Record for one store or business unit. Each column appears in many places in this class: a
''' backing field, a property, a parameter and assignment in the full constructor, a read in each of
''' the three loading constructors, an Items key, an assignment in Empty and a name in
''' PropertyInformation. The string-keyed places raise no compile error when they fall out of step
''' with the rest. So adding, renaming or retyping a column means touching every one of them, with
''' the same spelling and case. The class is Serializable, so binary serialization carries every
''' instance field, including the cached Items dictionary once it has been built.
''' </summary>
<Serializable()> _
Public Class Entity
    Inherits Brinofen.Common.Domain.EntityBase

#Region " Member Variables "
    ''' <summary>
    ''' Fields are hidden from the debugger because each is already shown through the property of
    ''' the same name. Without this, every value would be listed twice. The loaders pass a sentinel
    ''' as the fallback for a missing value instead of 0. Longs, Integers, Shorts, Doubles and
    ''' Decimals use their MinValue. Dates use MxConstants.DATETIME_NULL. Strings use Nothing from
    ''' rows and readers, and String.Empty from dictionaries and Empty. Code reading these values
    ''' must test for the sentinel before doing arithmetic or using the value as a key.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _entityID as Long 
    ''' <summary>
    ''' The record's name text. It is held exactly as given, with no trimming or length limit in
    ''' this class. The row and reader loaders leave it Nothing when they find no value, so any
    ''' caller using Length, Trim or ToUpper on it must allow for Nothing first.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _entity as String 
    ''' <summary>
    ''' A Long key with Long.MinValue, -9223372036854775808, as the missing marker. Under VB's
    ''' default overflow checking, EntityTypeID - 1 or -EntityTypeID on a missing value throws
    ''' OverflowException. EntityTypeID + 1 quietly gives -9223372036854775807.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _entityTypeID as Long 
    ''' <summary>
    ''' Stored as a bare Long. This class looks up no other record, so it accepts any value,
    ''' including Long.MinValue from a loader or this record's own EntityID. Code that follows
    ''' owners upward meets the sentinel as an ordinary number unless it tests for it.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _ownerEntityID as Long 
    ''' <summary>
    ''' First of two address lines. Rows and readers give Nothing for a missing line, and
    ''' dictionaries and Empty give String.Empty, so String.IsNullOrEmpty(Address1) treats every
    ''' source alike.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _address1 as String 
    ''' <summary>
    ''' Independent of Address1. Nothing here requires Address1 to be filled before Address2, so a
    ''' record may carry only a second line, or neither.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _address2 as String 
    ''' <summary>
    ''' City, State, PostCode and Country are stored and reported separately. Setting all four on a
    ''' built object runs four setters. Each real change reports its own name, and only the first of
    ''' them finds a built Items dictionary to drop.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _city as String 
    ''' <summary>
    ''' Plain address text, read from the column "State" and keyed "State" in Items. It is just
    ''' another String column, compared exactly by its setter.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _state as String 
    ''' <summary>
    ''' Kept as text, so leading zeros survive: "0800" stays "0800", where a numeric type would hold
    ''' 800. The setter compares exactly, so "0800" and "800" are two different values.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _postCode as String 
    ''' <summary>
    ''' Free text with no list of allowed values behind it. Two spellings of the same country are
    ''' different values to the setter and to any grouping by this field.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _country as String 
    ''' <summary>
    ''' Free text. No digit or format check runs, so spaces, brackets and plus signs are stored as
    ''' given. Two numbers that differ only in spacing compare unequal.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _telephone as String 
    ''' <summary>
    ''' Same rules as Telephone: free text, Nothing or String.Empty when missing depending on the
    ''' loader, and no format check.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _fax as String 
    ''' <summary>
    ''' Start of a second address with the same shape as Address1 through Country. No code here
    ''' copies one address into the other, so a blank mail address stays blank even when the first
    ''' address is filled.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _mailAddress1 as String 
    ''' <summary>
    ''' Independent of MailAddress1, in the same way that Address2 is independent of Address1.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _mailAddress2 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _mailCity as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _mailState as String 
    ''' <summary>
    ''' Text for the same reason as PostCode: leading zeros and letters are kept, and "0800" differs
    ''' from "800".
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _mailPostCode as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _mailCountry as String 
    ''' <summary>
    ''' A Long that falls back to Long.MinValue. Nothing here looks the value up or checks for
    ''' cycles, so two records that name each other are both stored without complaint, and code that
    ''' follows the chain has to stop itself.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _reportsTo as Long 
    ''' <summary>
    ''' Free text. This class neither parses nor restricts it, and any meaning comes from the code
    ''' that reads it.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _style as String 
    ''' <summary>
    ''' Backing field for the property declared as [Class]. The field needs no brackets because
    ''' _class, with its underscore, is not a keyword.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _class as String 
    ''' <summary>
    ''' Text status, separate from the isactive Boolean and the LiveStatus Integer. Nothing here
    ''' keeps the three consistent, so a record can have isactive False and LiveStatus 0 while
    ''' Status holds any text at all.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _status as String 
    ''' <summary>
    ''' Free text with no list of allowed values. Case and spelling differences make different
    ''' values.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _territory as String 
    ''' <summary>
    ''' Free text, stored and compared exactly as given.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _ownership as String 
    ''' <summary>
    ''' Held as text rather than as a numeric key. Two spellings of the same value are two different
    ''' values to the setter.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _areaManager as String 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing. A range test such as CurrentPeriod &lt; limit is
    ''' True for a missing value, because Long.MinValue is below every real number, so range checks
    ''' have to rule out the sentinel first.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _currentPeriod as Long 
    ''' <summary>
    ''' A Long, not an amount type, falling back to Long.MinValue. It is stored and compared as a
    ''' plain number only.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _currency as Long 
    ''' <summary>
    ''' Short sentinel is Short.MinValue, -32768, so a stored TaxCode of 0 and a missing one stay
    ''' distinguishable.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _taxCode as Short 
    ''' <summary>
    ''' An Integer with Integer.MinValue for missing. A test written as ApplyTax_Product &lt;&gt; 0
    ''' is True for a missing value, so a missing setting reads as switched on unless the sentinel
    ''' is checked.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _applyTax_Product as Integer 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing. FiscalYear + 1 on a missing value gives
    ''' -9223372036854775807 without error, while FiscalYear - 1 throws OverflowException under VB's
    ''' default checking.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _fiscalYear as Long 
    ''' <summary>
    ''' Held as text, so any spaces in the value are kept exactly. No checksum or length check runs
    ''' here, and ABN and ACN are separate fields with nothing linking them.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _aBN as String 
    ''' <summary>
    ''' Free text, independent of the contact names that follow it.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _legalOwner as String 
    ''' <summary>
    ''' The unnumbered contact set. Its six strings are independent, so nothing requires a name when
    ''' a phone or email is present, or the reverse.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _firstName as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _lastName as String 
    ''' <summary>
    ''' Separate from the Telephone and Fax fields above. A value in one is never copied into the
    ''' other.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Phone as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Fax as String 
    ''' <summary>
    ''' No address format check runs. Any text, including Nothing, is accepted as given.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Email as String 
    ''' <summary>
    ''' Independent of Contact_Phone, and both may hold the same number.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Mobile as String 
    ''' <summary>
    ''' Numbered contact sets 1 to 3 repeat the shape of the unnumbered set. Each set is its own
    ''' group of properties, not a collection, so code walking all contacts must name all four sets.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _firstName1 as String 
    ''' <summary>
    ''' Set 1 mirrors FirstName through Contact_Mobile field for field. The suffix 1 appears in the
    ''' field, property, column name and Items key alike, and all four must keep it.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _lastName1 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Phone1 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Fax1 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Email1 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Mobile1 as String 
    ''' <summary>
    ''' Set 2 follows the same pattern with the suffix 2 in every name.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _firstName2 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _lastName2 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Phone2 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Fax2 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Email2 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Mobile2 as String 
    ''' <summary>
    ''' Set 3, the last contact set, with the suffix 3 in every name.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _firstName3 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _lastName3 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Phone3 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Fax3 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Email3 as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _contact_Mobile3 as String 
    ''' <summary>
    ''' A DateTime cannot be Nothing. Every loader and Empty therefore use MxConstants.DATETIME_NULL
    ''' for a missing date, and tests for "no date" should compare against that same constant. New()
    ''' leaves these fields at DateTime's own default instead.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _openDate as DateTime 
    ''' <summary>
    ''' No ordering rule with OpenDate. A CloseDate earlier than OpenDate is stored as given, and a
    ''' missing CloseDate holds MxConstants.DATETIME_NULL rather than any far-future date.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _closeDate as DateTime 
    ''' <summary>
    ''' A Long that falls back to Long.MinValue. It is not looked up here.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _distributorID as Long 
    ''' <summary>
    ''' Free text. This class holds no fixed list of allowed values for it.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _forecastNewStoreEstimateType as String 
    ''' <summary>
    ''' A Long that falls back to Long.MinValue. The class never compares it with EntityID, so a
    ''' record may name itself here.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _forecastSimilarStoreID as Long 
    ''' <summary>
    ''' Double.MinValue is about -1.797E+308. Adding an ordinary amount leaves it unchanged
    ''' (Double.MinValue + 100 = Double.MinValue), and doubling it gives -Infinity. An unchecked
    ''' missing percent therefore quietly distorts a result instead of raising an error.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _forecastNewStorePercent as Double 
    ''' <summary>
    ''' Same Double.MinValue fallback as ForecastNewStorePercent. Neither percent is limited to a
    ''' range, and nothing here says whether 50 or 0.5 means half. The scale is whatever the source
    ''' supplies.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _forecastStoreForecastPercent as Double 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _locationID as Long 
    ''' <summary>
    ''' Free text with no list of allowed values.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _siteType as String 
    ''' <summary>
    ''' Free text, independent of SiteType.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _returnType as String 
    ''' <summary>
    ''' An Integer, not a Boolean. Any value is accepted, and a missing one is Integer.MinValue,
    ''' which a &lt;&gt; 0 test treats as set.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _performForecast as Integer 
    ''' <summary>
    ''' Free text. This class holds no list of allowed values.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _royaltyModel as String 
    ''' <summary>
    ''' A Double, so decimal fractions are binary approximations: 0.1 + 0.2 gives
    ''' 0.30000000000000004. Unlike the Decimal float amounts further down, sums of these can drift
    ''' by tiny amounts.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _principalRoyalty as Double 
    ''' <summary>
    ''' An Integer that falls back to Integer.MinValue.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _payNote as Integer 
    ''' <summary>
    ''' Free text, separate from PayAdFundInstruction. Neither is parsed here.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _payFeesInstruction as String 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _payAdFundInstruction as String 
    ''' <summary>
    ''' An Integer rather than a Boolean. A test written as = 1 and one written as &lt;&gt; 0
    ''' disagree for 2 and for the Integer.MinValue fallback, so every caller has to read the flag
    ''' the same way.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _includeInStoreSales as Integer 
    ''' <summary>
    ''' This exact spelling is shared by the field, property, column name, Items key and reflection
    ''' lookup. Changing it in one place and not the others breaks loading or lookups.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _incldeInPurchaseReports as Integer 
    ''' <summary>
    ''' An Integer flag with Integer.MinValue as its missing value, read by the same &lt;&gt; 0
    ''' rules as IncludeInStoreSales.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _includeInBudgetReports as Integer 
    ''' <summary>
    ''' Another Integer flag. Any Integer is accepted, and a missing one is Integer.MinValue.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _includeInManageReports as Integer 
    ''' <summary>
    ''' An Integer, not a Boolean, with Integer.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _useGPManager as Integer 
    ''' <summary>
    ''' An Integer flag. A missing value is Integer.MinValue, which reads as non-zero.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _useSpeedOfService as Integer 
    ''' <summary>
    ''' Text. Comparing two times as strings orders them character by character, so "9:00" sorts
    ''' after "10:00". Comparing OpenTime with CloseTime correctly needs them parsed first.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _openTime as String 
    ''' <summary>
    ''' No rule ties CloseTime to OpenTime. A CloseTime that sorts before OpenTime is stored
    ''' unchanged.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _closeTime as String 
    ''' <summary>
    ''' An Integer that is Integer.MinValue when missing. Nothing here derives it from OpenTime or
    ''' checks the two against each other.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _openSegment as Integer 
    ''' <summary>
    ''' Nothing checks that CloseSegment is at or above OpenSegment. Either may be Integer.MinValue
    ''' on its own.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _closeSegment as Integer 
    ''' <summary>
    ''' Free text, independent of the Entity name field.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _storeTitle as String 
    ''' <summary>
    ''' Text, not a number, so "007" and "7" are different values and sort as text: "10" comes
    ''' before "9".
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _storeNumber as String 
    ''' <summary>
    ''' An Integer that is Integer.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _kPICOGS as Integer 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing. It is not looked up here.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _defaultAccountLinkID as Long 
    ''' <summary>
    ''' A free-text code that is not checked against any list.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _gLAssignmentCode as String 
    ''' <summary>
    ''' A free-text code, independent of GLAssignmentCode.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _gLCostCentreCode as String 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _accSystemID as Long 
    ''' <summary>
    ''' Byte has no negative values. The loaders therefore fall back to CByte(0), and Empty assigns
    ''' Byte.MinValue, which is also 0. A missing PurchaseJournal cannot be told apart from a stored
    ''' 0.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _purchaseJournal as Byte 
    ''' <summary>
    ''' Held as String, not Long, unlike most ...ID fields here. A missing value is therefore
    ''' Nothing or String.Empty rather than Long.MinValue, and "01" and "1" differ.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _payrollCompanyID as String 
    ''' <summary>
    ''' A String ID with the same rules as PayrollCompanyID. It is not linked to the company value.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _payrollDivisionID as String 
    ''' <summary>
    ''' A String ID like the two above. All three payroll values are independent.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _payrollDepartmentID as String 
    ''' <summary>
    ''' Double so that offsets that are not whole hours fit, e.g. 9.5 or 5.75. Missing is
    ''' Double.MinValue, because 0 is itself a valid offset.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _timeZoneOffsetHours as Double 
    ''' <summary>
    ''' An Integer, while CultureID is a Long. Nothing here links the two or checks that they agree.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _languageId as Integer 
    ''' <summary>
    ''' A String ID. A missing value is Nothing or String.Empty, not a MinValue sentinel.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _quatroID as String 
    ''' <summary>
    ''' Stored as text. No pattern is checked here, so an unusable pattern only shows up when some
    ''' caller hands it to a formatting routine.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _longDateFormat as String 
    ''' <summary>
    ''' Independent of LongDateFormat and subject to the same lack of checking.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _shortDateFormat as String 
    ''' <summary>
    ''' A Double that is Double.MinValue when missing. Adding 0.1 ten times to 0 gives
    ''' 0.9999999999999999, not 1, so equality tests on balances need a tolerance.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _currentbalance as Double 
    ''' <summary>
    ''' A Boolean has no spare value for "missing". Every loader and Empty fall back to False, which
    ''' is indistinguishable from a stored False.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _isactive as Boolean 
    ''' <summary>
    ''' Decimal arithmetic always checks for overflow. DefaultStoreFloat - 1 on a missing value
    ''' (Decimal.MinValue) throws OverflowException instead of producing a number, so test for the
    ''' sentinel first.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _defaultStoreFloat as Decimal 
    ''' <summary>
    ''' A Decimal like DefaultStoreFloat, with the same Decimal.MinValue fallback and the same
    ''' overflow on arithmetic with that fallback.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _defaultRegisterFloat as Decimal 
    ''' <summary>
    ''' A Decimal that is Decimal.MinValue when missing. Nothing here keeps it above or below
    ''' DefaultStoreFloat.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _targetStoreFloat as Decimal 
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _numberOfRegisterFloats as Integer 
    ''' <summary>
    ''' Free text with no list of allowed values.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _orderRouting as String 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _cultureID as Long 
    ''' <summary>
    ''' An Integer that is Integer.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _webSiteID as Integer 
    ''' <summary>
    ''' A Double, whereas DefaultStoreFloat and its neighbours are Decimal. In VB, Decimal + Double
    ''' yields a Double, so mixing the two quietly gives up Decimal's exact cents.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _storeChangeFund as Double 
    ''' <summary>
    ''' Falls back to MxConstants.DATETIME_NULL like the other dates. New() leaves it at DateTime's
    ''' own default.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _exportStartDate as DateTime 
    ''' <summary>
    ''' Also a Double, though it sits among Decimal float amounts. It is Double.MinValue when
    ''' missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _defaultStoreTotalFloat as Double 
    ''' <summary>
    ''' These five rates start with the values the three loaders pass as fallbacks and that Empty
    ''' assigns: 40, 1.5, 2, 0 and 0.05. An object from New(), one loaded without these columns, and
    ''' Empty therefore all agree on them. Changing a default means changing it in the initializer,
    ''' all three loaders and Empty together. Unlike the other numbers, these fall back to usable
    ''' values, not a MinValue sentinel.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _overTimeThreshold as Double = 40 
    ''' <summary>
    ''' Initialized to 1.5, which is also the loaders' fallback. The setter accepts any Double,
    ''' including values below 1.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _overTimeRate as Double = 1.5 
    ''' <summary>
    ''' Initialized to the whole number 2. As a Double field it holds 2.0.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _holidayRate as Double = 2 
    ''' <summary>
    ''' The explicit 0 matches Double's own default. It is written out so that the five rate
    ''' defaults read as one set.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _taxRate as Double = 0 
    ''' <summary>
    ''' 0.05 has no exact binary form, so the stored Double is the nearest value to it. Compare a
    ''' computed rate with a tolerance rather than with =.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _dMRRate as Double = 0.05 
    ''' <summary>
    ''' A Short, unlike the Integer and Long IDs around it. A missing value is Short.MinValue,
    ''' -32768.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _skinId as Short 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _vendorID as Long 
    ''' <summary>
    ''' Text, so any leading zeros are kept exactly.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _gLN as String 
    ''' <summary>
    ''' Like isactive, falls back to False in every loader and in Empty, so False may also mean "not
    ''' loaded".
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _isFeeTaxable as Boolean 
    ''' <summary>
    ''' An Integer that is Integer.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _labourZoneTypeID as Integer 
    ''' <summary>
    ''' Free text.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _description2 as String 
    ''' <summary>
    ''' Nothing ties SellingArea to GrossArea. With GrossArea missing, SellingArea / GrossArea for a
    ''' SellingArea of 500 is 500 / -2147483648, about -2.3E-07: a tiny wrong ratio rather than an
    ''' error.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _grossArea as Integer 
    ''' <summary>
    ''' An Integer that is Integer.MinValue when missing. It may exceed GrossArea.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _sellingArea as Integer 
    ''' <summary>
    ''' A DateTime with DATETIME_NULL for missing. No rule orders it against ReopenDate, OpenDate or
    ''' CloseDate.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _tempCloseDate as DateTime 
    ''' <summary>
    ''' ReopenDate may be earlier than TempCloseDate. It is stored as given.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _reopenDate as DateTime 
    ''' <summary>
    ''' An Integer that is Integer.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _trafficCounterID as Integer 
    ''' <summary>
    ''' An Integer that is Integer.MinValue when missing.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _testMarketID as Integer 
    ''' <summary>
    ''' The only Nullable field. "No calendar" is Nothing, not a sentinel, so test HasValue (or
    ''' IsNot Nothing) instead of comparing with Integer.MinValue.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _calendarID as Integer? 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing. Like OwnerEntityID, it is not looked up here.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _viewRightsEntityID as Long 
    ''' <summary>
    ''' Separate from the four contact email fields. Nothing copies values between them or checks
    ''' the format.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _storeEmail as String 
    ''' <summary>
    ''' Decimal.MinValue (about -7.9E+28) lies far outside ±90 and ±180, so a missing coordinate
    ''' cannot pass for a real position. It must still be filtered out before any distance or
    ''' mapping calculation.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _latitude as Decimal 
    ''' <summary>
    ''' A Decimal with Decimal.MinValue for missing, like Latitude. The setter checks neither value
    ''' against a range, so 200 is accepted.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _longitude as Decimal 
    ''' <summary>
    ''' Text kept alongside TimeZoneOffsetHours. Nothing here derives one from the other or checks
    ''' that they agree.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _timeZone as String 
    ''' <summary>
    ''' Held as text, separate from ABN, with no format check.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _aCN as String 
    ''' <summary>
    ''' Plain text. It is not parsed, so a malformed value is stored as given and compared only as a
    ''' string.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _storeIPAddress as String 
    ''' <summary>
    ''' The explicit 0 matches Integer's default. LiveStatus is the one Integer whose loaders and
    ''' Empty use 0 instead of Integer.MinValue, so a missing LiveStatus reads as 0.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _liveStatus as Integer = 0 
    ''' <summary>
    ''' A Long that is Long.MinValue when missing. It is the last entry in every list in this class:
    ''' the full constructor, each loader, Items, Empty and PropertyInformation.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> private _promotionPathID as Long 
#End Region   

#Region "Consts"
    ''' <summary>
    ''' Shared, so one instance serves the whole AppDomain. Shared fields are not part of the binary
    ''' serialization of an Entity.
    ''' </summary>
    <DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private Shared _empty as Entity 
#End Region


#Region " Properties "

    ''' <remarks>Primary method of Identifying an instance of business object Entity </remarks>    
    Public Overridable Property EntityID () as Long 
        Get
            ' Returns the raw field. No getter in this class translates a sentinel, so a missing
            ' EntityID reads as Long.MinValue here and in Items alike.
            Return _entityID
        End Get
        Set(value As Long)
            ' Setter pattern used by every property. It compares first, so assigning the value
            ' already held writes nothing, reports nothing and keeps the cached Items. Only a real
            ' change writes the field, reports it by name and drops the cache. Long.Equals is a
            ' plain value comparison.
            If Not _entityID.Equals(value) Then
                ' The field is written before the change is reported, so anything reacting to
                ' OnPropertyChanged reads the new value through the getter.
                _entityID = value
                ' The string must equal the property name exactly, including case, for anything
                ' that matches changes by name. A property rename has to update this literal by
                ' hand.
                OnPropertyChanged("EntityID")
                ' Drops the cached Items dictionary so the next read rebuilds it with the new
                ' value. This runs after the change is reported. A listener that reads Items
                ' during OnPropertyChanged may therefore get the dictionary built before this
                ' change.
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Entity() as String 
        Get
            ' A missing name reads as Nothing after the row or reader loader or New(), and as
            ' String.Empty after the dictionary loader or Empty.
            Return _entity
        End Get
        Set(value As String)
            ' The shared String.Equals compares ordinally and case-sensitively, and treats Nothing
            ' and "" as different. Changing "abc" to "ABC", or Nothing to String.Empty, counts as
            ' a change and is reported.
            If Not String.Equals(_entity, value) Then
                _entity = value
                OnPropertyChanged("Entity")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityTypeID () as Long 
        Get
            Return _entityTypeID
        End Get
        Set(value As Long)
            ' The loaders pass Long.MinValue as the fallback here. Callers that use EntityTypeID
            ' to look up a type should test for it first.
            If Not _entityTypeID.Equals(value) Then
                _entityTypeID = value
                OnPropertyChanged("EntityTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OwnerEntityID () as Long 
        Get
            Return _ownerEntityID
        End Get
        Set(value As Long)
            If Not _ownerEntityID.Equals(value) Then
                _ownerEntityID = value
                OnPropertyChanged("OwnerEntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Address1() as String 
        Get
            Return _address1
        End Get
        Set(value As String)
            If Not String.Equals(_address1, value) Then
                _address1 = value
                OnPropertyChanged("Address1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Address2() as String 
        Get
            Return _address2
        End Get
        Set(value As String)
            If Not String.Equals(_address2, value) Then
                _address2 = value
                OnPropertyChanged("Address2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property City() as String 
        Get
            Return _city
        End Get
        Set(value As String)
            If Not String.Equals(_city, value) Then
                _city = value
                OnPropertyChanged("City")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property State() as String 
        Get
            Return _state
        End Get
        Set(value As String)
            If Not String.Equals(_state, value) Then
                _state = value
                OnPropertyChanged("State")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PostCode() as String 
        Get
            Return _postCode
        End Get
        Set(value As String)
            If Not String.Equals(_postCode, value) Then
                _postCode = value
                OnPropertyChanged("PostCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Country() as String 
        Get
            Return _country
        End Get
        Set(value As String)
            If Not String.Equals(_country, value) Then
                _country = value
                OnPropertyChanged("Country")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Telephone() as String 
        Get
            Return _telephone
        End Get
        Set(value As String)
            If Not String.Equals(_telephone, value) Then
                _telephone = value
                OnPropertyChanged("Telephone")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Fax() as String 
        Get
            Return _fax
        End Get
        Set(value As String)
            If Not String.Equals(_fax, value) Then
                _fax = value
                OnPropertyChanged("Fax")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailAddress1() as String 
        Get
            Return _mailAddress1
        End Get
        Set(value As String)
            If Not String.Equals(_mailAddress1, value) Then
                _mailAddress1 = value
                OnPropertyChanged("MailAddress1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailAddress2() as String 
        Get
            Return _mailAddress2
        End Get
        Set(value As String)
            If Not String.Equals(_mailAddress2, value) Then
                _mailAddress2 = value
                OnPropertyChanged("MailAddress2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailCity() as String 
        Get
            Return _mailCity
        End Get
        Set(value As String)
            If Not String.Equals(_mailCity, value) Then
                _mailCity = value
                OnPropertyChanged("MailCity")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailState() as String 
        Get
            Return _mailState
        End Get
        Set(value As String)
            If Not String.Equals(_mailState, value) Then
                _mailState = value
                OnPropertyChanged("MailState")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailPostCode() as String 
        Get
            Return _mailPostCode
        End Get
        Set(value As String)
            If Not String.Equals(_mailPostCode, value) Then
                _mailPostCode = value
                OnPropertyChanged("MailPostCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MailCountry() as String 
        Get
            Return _mailCountry
        End Get
        Set(value As String)
            If Not String.Equals(_mailCountry, value) Then
                _mailCountry = value
                OnPropertyChanged("MailCountry")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ReportsTo () as Long 
        Get
            Return _reportsTo
        End Get
        Set(value As Long)
            If Not _reportsTo.Equals(value) Then
                _reportsTo = value
                OnPropertyChanged("ReportsTo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Style() as String 
        Get
            Return _style
        End Get
        Set(value As String)
            If Not String.Equals(_style, value) Then
                _style = value
                OnPropertyChanged("Style")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The brackets only escape the keyword. The property's name is Class: that is the name
    ''' reported here, the Items key and the name PropertyInformation looks up by reflection.
    ''' </summary>
    Public Overridable Property [Class]() as String 
        Get
            Return _class
        End Get
        Set(value As String)
            If Not String.Equals(_class, value) Then
                _class = value
                OnPropertyChanged("Class")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Status() as String 
        Get
            Return _status
        End Get
        Set(value As String)
            If Not String.Equals(_status, value) Then
                _status = value
                OnPropertyChanged("Status")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Territory() as String 
        Get
            Return _territory
        End Get
        Set(value As String)
            If Not String.Equals(_territory, value) Then
                _territory = value
                OnPropertyChanged("Territory")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Ownership() as String 
        Get
            Return _ownership
        End Get
        Set(value As String)
            If Not String.Equals(_ownership, value) Then
                _ownership = value
                OnPropertyChanged("Ownership")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AreaManager() as String 
        Get
            Return _areaManager
        End Get
        Set(value As String)
            If Not String.Equals(_areaManager, value) Then
                _areaManager = value
                OnPropertyChanged("AreaManager")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CurrentPeriod () as Long 
        Get
            Return _currentPeriod
        End Get
        Set(value As Long)
            If Not _currentPeriod.Equals(value) Then
                _currentPeriod = value
                OnPropertyChanged("CurrentPeriod")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Currency () as Long 
        Get
            Return _currency
        End Get
        Set(value As Long)
            If Not _currency.Equals(value) Then
                _currency = value
                OnPropertyChanged("Currency")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TaxCode () as Short 
        Get
            ' Returns a Short. Widening it to Integer keeps -32768 for a missing value, so the
            ' sentinel test still works after conversion.
            Return _taxCode
        End Get
        Set(value As Short)
            ' Short.Equals is a value comparison, and Short.MinValue (-32768) is the loaders'
            ' fallback. Under Option Strict, callers holding an Integer must convert explicitly,
            ' and CShort(40000) throws OverflowException.
            If Not _taxCode.Equals(value) Then
                _taxCode = value
                OnPropertyChanged("TaxCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ApplyTax_Product () as Integer 
        Get
            Return _applyTax_Product
        End Get
        Set(value As Integer)
            ' Stored as an Integer and accepted as given. Nothing in this class limits the value
            ' to a fixed set, and Integer.MinValue is the loaders' fallback.
            If Not _applyTax_Product.Equals(value) Then
                _applyTax_Product = value
                OnPropertyChanged("ApplyTax_Product")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FiscalYear () as Long 
        Get
            Return _fiscalYear
        End Get
        Set(value As Long)
            If Not _fiscalYear.Equals(value) Then
                _fiscalYear = value
                OnPropertyChanged("FiscalYear")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ABN() as String 
        Get
            Return _aBN
        End Get
        Set(value As String)
            If Not String.Equals(_aBN, value) Then
                _aBN = value
                OnPropertyChanged("ABN")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LegalOwner() as String 
        Get
            Return _legalOwner
        End Get
        Set(value As String)
            If Not String.Equals(_legalOwner, value) Then
                _legalOwner = value
                OnPropertyChanged("LegalOwner")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FirstName() as String 
        Get
            Return _firstName
        End Get
        Set(value As String)
            If Not String.Equals(_firstName, value) Then
                _firstName = value
                OnPropertyChanged("FirstName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LastName() as String 
        Get
            Return _lastName
        End Get
        Set(value As String)
            If Not String.Equals(_lastName, value) Then
                _lastName = value
                OnPropertyChanged("LastName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Phone() as String 
        Get
            Return _contact_Phone
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Phone, value) Then
                _contact_Phone = value
                OnPropertyChanged("Contact_Phone")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Fax() as String 
        Get
            Return _contact_Fax
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Fax, value) Then
                _contact_Fax = value
                OnPropertyChanged("Contact_Fax")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Email() as String 
        Get
            Return _contact_Email
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Email, value) Then
                _contact_Email = value
                OnPropertyChanged("Contact_Email")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Mobile() as String 
        Get
            Return _contact_Mobile
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Mobile, value) Then
                _contact_Mobile = value
                OnPropertyChanged("Contact_Mobile")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FirstName1() as String 
        Get
            Return _firstName1
        End Get
        Set(value As String)
            If Not String.Equals(_firstName1, value) Then
                _firstName1 = value
                OnPropertyChanged("FirstName1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LastName1() as String 
        Get
            Return _lastName1
        End Get
        Set(value As String)
            If Not String.Equals(_lastName1, value) Then
                _lastName1 = value
                OnPropertyChanged("LastName1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Phone1() as String 
        Get
            Return _contact_Phone1
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Phone1, value) Then
                _contact_Phone1 = value
                OnPropertyChanged("Contact_Phone1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Fax1() as String 
        Get
            Return _contact_Fax1
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Fax1, value) Then
                _contact_Fax1 = value
                OnPropertyChanged("Contact_Fax1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Email1() as String 
        Get
            Return _contact_Email1
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Email1, value) Then
                _contact_Email1 = value
                OnPropertyChanged("Contact_Email1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Mobile1() as String 
        Get
            Return _contact_Mobile1
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Mobile1, value) Then
                _contact_Mobile1 = value
                OnPropertyChanged("Contact_Mobile1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FirstName2() as String 
        Get
            Return _firstName2
        End Get
        Set(value As String)
            If Not String.Equals(_firstName2, value) Then
                _firstName2 = value
                OnPropertyChanged("FirstName2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LastName2() as String 
        Get
            Return _lastName2
        End Get
        Set(value As String)
            If Not String.Equals(_lastName2, value) Then
                _lastName2 = value
                OnPropertyChanged("LastName2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Phone2() as String 
        Get
            Return _contact_Phone2
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Phone2, value) Then
                _contact_Phone2 = value
                OnPropertyChanged("Contact_Phone2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Fax2() as String 
        Get
            Return _contact_Fax2
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Fax2, value) Then
                _contact_Fax2 = value
                OnPropertyChanged("Contact_Fax2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Email2() as String 
        Get
            Return _contact_Email2
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Email2, value) Then
                _contact_Email2 = value
                OnPropertyChanged("Contact_Email2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Mobile2() as String 
        Get
            Return _contact_Mobile2
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Mobile2, value) Then
                _contact_Mobile2 = value
                OnPropertyChanged("Contact_Mobile2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FirstName3() as String 
        Get
            Return _firstName3
        End Get
        Set(value As String)
            If Not String.Equals(_firstName3, value) Then
                _firstName3 = value
                OnPropertyChanged("FirstName3")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LastName3() as String 
        Get
            Return _lastName3
        End Get
        Set(value As String)
            If Not String.Equals(_lastName3, value) Then
                _lastName3 = value
                OnPropertyChanged("LastName3")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Phone3() as String 
        Get
            Return _contact_Phone3
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Phone3, value) Then
                _contact_Phone3 = value
                OnPropertyChanged("Contact_Phone3")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Fax3() as String 
        Get
            Return _contact_Fax3
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Fax3, value) Then
                _contact_Fax3 = value
                OnPropertyChanged("Contact_Fax3")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Email3() as String 
        Get
            Return _contact_Email3
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Email3, value) Then
                _contact_Email3 = value
                OnPropertyChanged("Contact_Email3")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Contact_Mobile3() as String 
        Get
            Return _contact_Mobile3
        End Get
        Set(value As String)
            If Not String.Equals(_contact_Mobile3, value) Then
                _contact_Mobile3 = value
                OnPropertyChanged("Contact_Mobile3")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OpenDate () as DateTime 
        Get
            ' Returned with whatever Kind it was stored with. The getter does no conversion to or
            ' from UTC.
            Return _openDate
        End Get
        Set(value As DateTime)
            ' DateTime.Equals compares ticks only and ignores Kind. Replacing a Local time with a
            ' Utc time of the same ticks is not seen as a change, and the old value, with its
            ' Kind, is kept.
            If Not _openDate.Equals(value) Then
                _openDate = value
                OnPropertyChanged("OpenDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CloseDate () as DateTime 
        Get
            Return _closeDate
        End Get
        Set(value As DateTime)
            If Not _closeDate.Equals(value) Then
                _closeDate = value
                OnPropertyChanged("CloseDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DistributorID () as Long 
        Get
            Return _distributorID
        End Get
        Set(value As Long)
            If Not _distributorID.Equals(value) Then
                _distributorID = value
                OnPropertyChanged("DistributorID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ForecastNewStoreEstimateType() as String 
        Get
            Return _forecastNewStoreEstimateType
        End Get
        Set(value As String)
            If Not String.Equals(_forecastNewStoreEstimateType, value) Then
                _forecastNewStoreEstimateType = value
                OnPropertyChanged("ForecastNewStoreEstimateType")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ForecastSimilarStoreID () as Long 
        Get
            Return _forecastSimilarStoreID
        End Get
        Set(value As Long)
            If Not _forecastSimilarStoreID.Equals(value) Then
                _forecastSimilarStoreID = value
                OnPropertyChanged("ForecastSimilarStoreID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ForecastNewStorePercent () as Double 
        Get
            Return _forecastNewStorePercent
        End Get
        Set(value As Double)
            ' Double.Equals treats NaN as equal to NaN, and 0.0 as equal to -0.0. Assigning NaN a
            ' second time reports nothing, and assigning -0.0 over 0.0 reports nothing and keeps
            ' 0.0.
            If Not _forecastNewStorePercent.Equals(value) Then
                _forecastNewStorePercent = value
                OnPropertyChanged("ForecastNewStorePercent")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ForecastStoreForecastPercent () as Double 
        Get
            Return _forecastStoreForecastPercent
        End Get
        Set(value As Double)
            ' Double.MinValue over Double.MinValue is no change, so re-assigning the missing
            ' marker reports nothing.
            If Not _forecastStoreForecastPercent.Equals(value) Then
                _forecastStoreForecastPercent = value
                OnPropertyChanged("ForecastStoreForecastPercent")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LocationID () as Long 
        Get
            Return _locationID
        End Get
        Set(value As Long)
            If Not _locationID.Equals(value) Then
                _locationID = value
                OnPropertyChanged("LocationID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SiteType() as String 
        Get
            Return _siteType
        End Get
        Set(value As String)
            If Not String.Equals(_siteType, value) Then
                _siteType = value
                OnPropertyChanged("SiteType")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ReturnType() as String 
        Get
            Return _returnType
        End Get
        Set(value As String)
            If Not String.Equals(_returnType, value) Then
                _returnType = value
                OnPropertyChanged("ReturnType")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PerformForecast () as Integer 
        Get
            Return _performForecast
        End Get
        Set(value As Integer)
            ' Integer comparison. 1 to 2 is a reported change even if callers treat both values as
            ' "on".
            If Not _performForecast.Equals(value) Then
                _performForecast = value
                OnPropertyChanged("PerformForecast")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property RoyaltyModel() as String 
        Get
            Return _royaltyModel
        End Get
        Set(value As String)
            If Not String.Equals(_royaltyModel, value) Then
                _royaltyModel = value
                OnPropertyChanged("RoyaltyModel")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PrincipalRoyalty () as Double 
        Get
            Return _principalRoyalty
        End Get
        Set(value As Double)
            ' Exact Double comparison. Assigning 0.1 + 0.2 over a stored 0.3 counts as a change,
            ' because the two differ in the last bit.
            If Not _principalRoyalty.Equals(value) Then
                _principalRoyalty = value
                OnPropertyChanged("PrincipalRoyalty")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PayNote () as Integer 
        Get
            Return _payNote
        End Get
        Set(value As Integer)
            If Not _payNote.Equals(value) Then
                _payNote = value
                OnPropertyChanged("PayNote")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PayFeesInstruction() as String 
        Get
            Return _payFeesInstruction
        End Get
        Set(value As String)
            If Not String.Equals(_payFeesInstruction, value) Then
                _payFeesInstruction = value
                OnPropertyChanged("PayFeesInstruction")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PayAdFundInstruction() as String 
        Get
            Return _payAdFundInstruction
        End Get
        Set(value As String)
            If Not String.Equals(_payAdFundInstruction, value) Then
                _payAdFundInstruction = value
                OnPropertyChanged("PayAdFundInstruction")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IncludeInStoreSales () as Integer 
        Get
            Return _includeInStoreSales
        End Get
        Set(value As Integer)
            ' Changing 1 to -1 is reported and clears Items, since only the Integer values are
            ' compared.
            If Not _includeInStoreSales.Equals(value) Then
                _includeInStoreSales = value
                OnPropertyChanged("IncludeInStoreSales")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same spelling rule as the field: the property name, column name and Items key must all keep
    ''' this exact form.
    ''' </summary>
    Public Overridable Property IncldeInPurchaseReports () as Integer 
        Get
            Return _incldeInPurchaseReports
        End Get
        Set(value As Integer)
            If Not _incldeInPurchaseReports.Equals(value) Then
                _incldeInPurchaseReports = value
                OnPropertyChanged("IncldeInPurchaseReports")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IncludeInBudgetReports () as Integer 
        Get
            Return _includeInBudgetReports
        End Get
        Set(value As Integer)
            If Not _includeInBudgetReports.Equals(value) Then
                _includeInBudgetReports = value
                OnPropertyChanged("IncludeInBudgetReports")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IncludeInManageReports () as Integer 
        Get
            Return _includeInManageReports
        End Get
        Set(value As Integer)
            If Not _includeInManageReports.Equals(value) Then
                _includeInManageReports = value
                OnPropertyChanged("IncludeInManageReports")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UseGPManager () as Integer 
        Get
            Return _useGPManager
        End Get
        Set(value As Integer)
            If Not _useGPManager.Equals(value) Then
                _useGPManager = value
                OnPropertyChanged("UseGPManager")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UseSpeedOfService () as Integer 
        Get
            Return _useSpeedOfService
        End Get
        Set(value As Integer)
            If Not _useSpeedOfService.Equals(value) Then
                _useSpeedOfService = value
                OnPropertyChanged("UseSpeedOfService")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held as text. Nothing here parses it or checks a time format, and Nothing and "" are
    ''' different values to this setter.
    ''' </summary>
    Public Overridable Property OpenTime() as String 
        Get
            Return _openTime
        End Get
        Set(value As String)
            If Not String.Equals(_openTime, value) Then
                _openTime = value
                OnPropertyChanged("OpenTime")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CloseTime() as String 
        Get
            Return _closeTime
        End Get
        Set(value As String)
            If Not String.Equals(_closeTime, value) Then
                _closeTime = value
                OnPropertyChanged("CloseTime")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OpenSegment () as Integer 
        Get
            Return _openSegment
        End Get
        Set(value As Integer)
            If Not _openSegment.Equals(value) Then
                _openSegment = value
                OnPropertyChanged("OpenSegment")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CloseSegment () as Integer 
        Get
            Return _closeSegment
        End Get
        Set(value As Integer)
            If Not _closeSegment.Equals(value) Then
                _closeSegment = value
                OnPropertyChanged("CloseSegment")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property StoreTitle() as String 
        Get
            Return _storeTitle
        End Get
        Set(value As String)
            If Not String.Equals(_storeTitle, value) Then
                _storeTitle = value
                OnPropertyChanged("StoreTitle")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property StoreNumber() as String 
        Get
            Return _storeNumber
        End Get
        Set(value As String)
            ' Text comparison, so replacing "7" with "07" is reported as a change.
            If Not String.Equals(_storeNumber, value) Then
                _storeNumber = value
                OnPropertyChanged("StoreNumber")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property KPICOGS () as Integer 
        Get
            Return _kPICOGS
        End Get
        Set(value As Integer)
            If Not _kPICOGS.Equals(value) Then
                _kPICOGS = value
                OnPropertyChanged("KPICOGS")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DefaultAccountLinkID () as Long 
        Get
            Return _defaultAccountLinkID
        End Get
        Set(value As Long)
            If Not _defaultAccountLinkID.Equals(value) Then
                _defaultAccountLinkID = value
                OnPropertyChanged("DefaultAccountLinkID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property GLAssignmentCode() as String 
        Get
            Return _gLAssignmentCode
        End Get
        Set(value As String)
            If Not String.Equals(_gLAssignmentCode, value) Then
                _gLAssignmentCode = value
                OnPropertyChanged("GLAssignmentCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property GLCostCentreCode() as String 
        Get
            Return _gLCostCentreCode
        End Get
        Set(value As String)
            If Not String.Equals(_gLCostCentreCode, value) Then
                _gLCostCentreCode = value
                OnPropertyChanged("GLCostCentreCode")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AccSystemID () as Long 
        Get
            Return _accSystemID
        End Get
        Set(value As Long)
            If Not _accSystemID.Equals(value) Then
                _accSystemID = value
                OnPropertyChanged("AccSystemID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PurchaseJournal () as Byte 
        Get
            ' Returns 0 both for a stored 0 and for a missing value.
            Return _purchaseJournal
        End Get
        Set(value As Byte)
            ' Byte covers 0 to 255. Under Option Strict, callers holding wider types convert
            ' explicitly, and CByte(256) throws OverflowException. 0 doubles as the "missing"
            ' value.
            If Not _purchaseJournal.Equals(value) Then
                _purchaseJournal = value
                OnPropertyChanged("PurchaseJournal")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PayrollCompanyID() as String 
        Get
            Return _payrollCompanyID
        End Get
        Set(value As String)
            If Not String.Equals(_payrollCompanyID, value) Then
                _payrollCompanyID = value
                OnPropertyChanged("PayrollCompanyID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PayrollDivisionID() as String 
        Get
            Return _payrollDivisionID
        End Get
        Set(value As String)
            If Not String.Equals(_payrollDivisionID, value) Then
                _payrollDivisionID = value
                OnPropertyChanged("PayrollDivisionID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PayrollDepartmentID() as String 
        Get
            Return _payrollDepartmentID
        End Get
        Set(value As String)
            If Not String.Equals(_payrollDepartmentID, value) Then
                _payrollDepartmentID = value
                OnPropertyChanged("PayrollDepartmentID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TimeZoneOffsetHours () as Double 
        Get
            Return _timeZoneOffsetHours
        End Get
        Set(value As Double)
            ' Fractional values such as 5.75 are valid, and so is 0. Only Double.MinValue means
            ' "not loaded".
            If Not _timeZoneOffsetHours.Equals(value) Then
                _timeZoneOffsetHours = value
                OnPropertyChanged("TimeZoneOffsetHours")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LanguageId () as Integer 
        Get
            Return _languageId
        End Get
        Set(value As Integer)
            If Not _languageId.Equals(value) Then
                _languageId = value
                OnPropertyChanged("LanguageId")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property QuatroID() as String 
        Get
            Return _quatroID
        End Get
        Set(value As String)
            If Not String.Equals(_quatroID, value) Then
                _quatroID = value
                OnPropertyChanged("QuatroID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LongDateFormat() as String 
        Get
            Return _longDateFormat
        End Get
        Set(value As String)
            If Not String.Equals(_longDateFormat, value) Then
                _longDateFormat = value
                OnPropertyChanged("LongDateFormat")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShortDateFormat() as String 
        Get
            Return _shortDateFormat
        End Get
        Set(value As String)
            If Not String.Equals(_shortDateFormat, value) Then
                _shortDateFormat = value
                OnPropertyChanged("ShortDateFormat")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lower-case name must stay as it is. Reflection in PropertyInformation, the Items key and
    ''' the column name all use "currentbalance" exactly. Dictionary keys are case-sensitive, so
    ''' Items("CurrentBalance") throws KeyNotFoundException.
    ''' </summary>
    Public Overridable Property currentbalance () as Double 
        Get
            Return _currentbalance
        End Get
        Set(value As Double)
            ' Exact Double equality. A balance recomputed as 0.30000000000000004 over a stored 0.3
            ' counts as a change and clears Items.
            If Not _currentbalance.Equals(value) Then
                _currentbalance = value
                OnPropertyChanged("currentbalance")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property isactive () as Boolean 
        Get
            ' False here covers both a stored False and a missing value. This getter cannot tell
            ' them apart.
            Return _isactive
        End Get
        Set(value As Boolean)
            ' Boolean.Equals. A missing isactive loads as False, the same as an inactive one. As
            ' with currentbalance, the lower-case name is used verbatim by Items and reflection.
            If Not _isactive.Equals(value) Then
                _isactive = value
                OnPropertyChanged("isactive")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DefaultStoreFloat () as Decimal 
        Get
            ' Returns Decimal.MinValue for a missing amount. Formatting it prints a large negative
            ' number rather than a blank.
            Return _defaultStoreFloat
        End Get
        Set(value As Decimal)
            ' Decimal.Equals compares numeric value and ignores scale. Setting 10.00 over a stored
            ' 10.0 is no change, and the field keeps 10.0, so anything formatting from the stored
            ' scale sees the old one.
            If Not _defaultStoreFloat.Equals(value) Then
                _defaultStoreFloat = value
                OnPropertyChanged("DefaultStoreFloat")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DefaultRegisterFloat () as Decimal 
        Get
            Return _defaultRegisterFloat
        End Get
        Set(value As Decimal)
            If Not _defaultRegisterFloat.Equals(value) Then
                _defaultRegisterFloat = value
                OnPropertyChanged("DefaultRegisterFloat")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TargetStoreFloat () as Decimal 
        Get
            Return _targetStoreFloat
        End Get
        Set(value As Decimal)
            If Not _targetStoreFloat.Equals(value) Then
                _targetStoreFloat = value
                OnPropertyChanged("TargetStoreFloat")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' A missing count is Integer.MinValue. For i = 1 To NumberOfRegisterFloats then runs zero
    ''' times, while multiplying the count by a float amount gives a large negative total.
    ''' </summary>
    Public Overridable Property NumberOfRegisterFloats () as Integer 
        Get
            Return _numberOfRegisterFloats
        End Get
        Set(value As Integer)
            If Not _numberOfRegisterFloats.Equals(value) Then
                _numberOfRegisterFloats = value
                OnPropertyChanged("NumberOfRegisterFloats")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OrderRouting() as String 
        Get
            Return _orderRouting
        End Get
        Set(value As String)
            If Not String.Equals(_orderRouting, value) Then
                _orderRouting = value
                OnPropertyChanged("OrderRouting")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CultureID () as Long 
        Get
            Return _cultureID
        End Get
        Set(value As Long)
            If Not _cultureID.Equals(value) Then
                _cultureID = value
                OnPropertyChanged("CultureID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property WebSiteID () as Integer 
        Get
            Return _webSiteID
        End Get
        Set(value As Integer)
            If Not _webSiteID.Equals(value) Then
                _webSiteID = value
                OnPropertyChanged("WebSiteID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property StoreChangeFund () as Double 
        Get
            Return _storeChangeFund
        End Get
        Set(value As Double)
            If Not _storeChangeFund.Equals(value) Then
                _storeChangeFund = value
                OnPropertyChanged("StoreChangeFund")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ExportStartDate () as DateTime 
        Get
            Return _exportStartDate
        End Get
        Set(value As DateTime)
            ' Tick comparison, so a later time on the same day is a change and is reported.
            If Not _exportStartDate.Equals(value) Then
                _exportStartDate = value
                OnPropertyChanged("ExportStartDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DefaultStoreTotalFloat () as Double 
        Get
            Return _defaultStoreTotalFloat
        End Get
        Set(value As Double)
            If Not _defaultStoreTotalFloat.Equals(value) Then
                _defaultStoreTotalFloat = value
                OnPropertyChanged("DefaultStoreTotalFloat")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at 40 and falls back to 40 when not loaded. The setter accepts any Double, including
    ''' 0 or a negative number.
    ''' </summary>
    Public Overridable Property OverTimeThreshold () as Double 
        Get
            Return _overTimeThreshold
        End Get
        Set(value As Double)
            ' 40 assigned over the initializer's 40 is no change, so an object from New() reports
            ' nothing until the value actually moves.
            If Not _overTimeThreshold.Equals(value) Then
                _overTimeThreshold = value
                OnPropertyChanged("OverTimeThreshold")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OverTimeRate () as Double 
        Get
            Return _overTimeRate
        End Get
        Set(value As Double)
            ' Accepts 0 and negative rates. There is no lower bound here.
            If Not _overTimeRate.Equals(value) Then
                _overTimeRate = value
                OnPropertyChanged("OverTimeRate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property HolidayRate () as Double 
        Get
            Return _holidayRate
        End Get
        Set(value As Double)
            If Not _holidayRate.Equals(value) Then
                _holidayRate = value
                OnPropertyChanged("HolidayRate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TaxRate () as Double 
        Get
            Return _taxRate
        End Get
        Set(value As Double)
            ' 0 is both the default and a legitimate stored rate, so "not loaded" and "no tax"
            ' cannot be told apart here.
            If Not _taxRate.Equals(value) Then
                _taxRate = value
                OnPropertyChanged("TaxRate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DMRRate () as Double 
        Get
            Return _dMRRate
        End Get
        Set(value As Double)
            If Not _dMRRate.Equals(value) Then
                _dMRRate = value
                OnPropertyChanged("DMRRate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SkinId () as Short 
        Get
            Return _skinId
        End Get
        Set(value As Short)
            If Not _skinId.Equals(value) Then
                _skinId = value
                OnPropertyChanged("SkinId")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property VendorID () as Long 
        Get
            Return _vendorID
        End Get
        Set(value As Long)
            If Not _vendorID.Equals(value) Then
                _vendorID = value
                OnPropertyChanged("VendorID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property GLN() as String 
        Get
            Return _gLN
        End Get
        Set(value As String)
            If Not String.Equals(_gLN, value) Then
                _gLN = value
                OnPropertyChanged("GLN")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IsFeeTaxable () as Boolean 
        Get
            Return _isFeeTaxable
        End Get
        Set(value As Boolean)
            ' Only a flip between True and False is reported. Assigning False to a fresh object
            ' reports nothing.
            If Not _isFeeTaxable.Equals(value) Then
                _isFeeTaxable = value
                OnPropertyChanged("IsFeeTaxable")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LabourZoneTypeID () as Integer 
        Get
            Return _labourZoneTypeID
        End Get
        Set(value As Integer)
            If Not _labourZoneTypeID.Equals(value) Then
                _labourZoneTypeID = value
                OnPropertyChanged("LabourZoneTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Description2() as String 
        Get
            Return _description2
        End Get
        Set(value As String)
            If Not String.Equals(_description2, value) Then
                _description2 = value
                OnPropertyChanged("Description2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property GrossArea () as Integer 
        Get
            Return _grossArea
        End Get
        Set(value As Integer)
            ' Accepts zero and negative areas as well as positive ones.
            If Not _grossArea.Equals(value) Then
                _grossArea = value
                OnPropertyChanged("GrossArea")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SellingArea () as Integer 
        Get
            Return _sellingArea
        End Get
        Set(value As Integer)
            ' Neither area setter checks the other value, so the two can be set in any order
            ' without an intermediate failure.
            If Not _sellingArea.Equals(value) Then
                _sellingArea = value
                OnPropertyChanged("SellingArea")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TempCloseDate () as DateTime 
        Get
            Return _tempCloseDate
        End Get
        Set(value As DateTime)
            If Not _tempCloseDate.Equals(value) Then
                _tempCloseDate = value
                OnPropertyChanged("TempCloseDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ReopenDate () as DateTime 
        Get
            Return _reopenDate
        End Get
        Set(value As DateTime)
            If Not _reopenDate.Equals(value) Then
                _reopenDate = value
                OnPropertyChanged("ReopenDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TrafficCounterID () as Integer 
        Get
            Return _trafficCounterID
        End Get
        Set(value As Integer)
            If Not _trafficCounterID.Equals(value) Then
                _trafficCounterID = value
                OnPropertyChanged("TrafficCounterID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TestMarketID () as Integer 
        Get
            Return _testMarketID
        End Get
        Set(value As Integer)
            If Not _testMarketID.Equals(value) Then
                _testMarketID = value
                OnPropertyChanged("TestMarketID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CalendarID () as Integer? 
        Get
            ' A missing calendar reads as Nothing. Calling .Value on it throws
            ' InvalidOperationException, while GetValueOrDefault() returns 0.
            Return _calendarID
        End Get
        Set(value As Integer?)
            ' Nullable.Equals treats two empty values as equal, and an empty value as never equal
            ' to a number. Nothing to 0, or 0 to Nothing, is a change, while 5 to 5 is not.
            If Not Nullable.Equals(_calendarID, value) Then
                _calendarID = value
                OnPropertyChanged("CalendarID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ViewRightsEntityID () as Long 
        Get
            Return _viewRightsEntityID
        End Get
        Set(value As Long)
            If Not _viewRightsEntityID.Equals(value) Then
                _viewRightsEntityID = value
                OnPropertyChanged("ViewRightsEntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property StoreEmail() as String 
        Get
            Return _storeEmail
        End Get
        Set(value As String)
            If Not String.Equals(_storeEmail, value) Then
                _storeEmail = value
                OnPropertyChanged("StoreEmail")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Latitude () as Decimal 
        Get
            Return _latitude
        End Get
        Set(value As Decimal)
            ' Same scale-ignoring Decimal comparison as the floats. Decimal.MinValue marks a
            ' missing coordinate.
            If Not _latitude.Equals(value) Then
                _latitude = value
                OnPropertyChanged("Latitude")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Longitude () as Decimal 
        Get
            Return _longitude
        End Get
        Set(value As Decimal)
            ' Decimal equality ignores scale, so 151.2 and 151.20 count as the same value, and the
            ' scale stored first is kept.
            If Not _longitude.Equals(value) Then
                _longitude = value
                OnPropertyChanged("Longitude")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TimeZone() as String 
        Get
            Return _timeZone
        End Get
        Set(value As String)
            If Not String.Equals(_timeZone, value) Then
                _timeZone = value
                OnPropertyChanged("TimeZone")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ACN() as String 
        Get
            Return _aCN
        End Get
        Set(value As String)
            If Not String.Equals(_aCN, value) Then
                _aCN = value
                OnPropertyChanged("ACN")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property StoreIPAddress() as String 
        Get
            Return _storeIPAddress
        End Get
        Set(value As String)
            ' Compared as text, so two spellings of one address that differ only in zero padding
            ' count as a change.
            If Not String.Equals(_storeIPAddress, value) Then
                _storeIPAddress = value
                OnPropertyChanged("StoreIPAddress")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LiveStatus () as Integer 
        Get
            Return _liveStatus
        End Get
        Set(value As Integer)
            ' 0 is the initializer, the loaders' fallback and Empty's value, so setting 0 on a
            ' fresh or empty object reports nothing.
            If Not _liveStatus.Equals(value) Then
                _liveStatus = value
                OnPropertyChanged("LiveStatus")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PromotionPathID () as Long 
        Get
            Return _promotionPathID
        End Get
        Set(value As Long)
            If Not _promotionPathID.Equals(value) Then
                _promotionPathID = value
                OnPropertyChanged("PromotionPathID")
                _items = Nothing
            End If
        End Set
    End Property


#End Region


#Region " Constructors "
    ''' <summary>
    ''' Fields keep the language defaults (0, Nothing, False, DateTime's default), except for the
    ''' initialized rate fields and LiveStatus. This is not the state of Empty, which holds MinValue
    ''' sentinels and empty strings. No setter runs, so nothing is reported and Items is built on
    ''' first read.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Takes one parameter per field, in field order. Long runs of parameters share a type, such as
    ''' the contact strings and the Integer report flags. A shifted positional argument therefore
    ''' still compiles and lands in the wrong field, which named arguments avoid. Values are stored
    ''' exactly as given: no sentinel substitution, no validation.
    ''' </summary>
    Public Sub New( _
         entityID As Long _
        ,entity As String _
        ,entityTypeID As Long _
        ,ownerEntityID As Long _
        ,address1 As String _
        ,address2 As String _
        ,city As String _
        ,state As String _
        ,postCode As String _
        ,country As String _
        ,telephone As String _
        ,fax As String _
        ,mailAddress1 As String _
        ,mailAddress2 As String _
        ,mailCity As String _
        ,mailState As String _
        ,mailPostCode As String _
        ,mailCountry As String _
        ,reportsTo As Long _
        ,style As String _
        ,[class] As String _
        ,status As String _
        ,territory As String _
        ,ownership As String _
        ,areaManager As String _
        ,currentPeriod As Long _
        ,currency As Long _
        ,taxCode As Short _
        ,applyTax_Product As Integer _
        ,fiscalYear As Long _
        ,aBN As String _
        ,legalOwner As String _
        ,firstName As String _
        ,lastName As String _
        ,contact_Phone As String _
        ,contact_Fax As String _
        ,contact_Email As String _
        ,contact_Mobile As String _
        ,firstName1 As String _
        ,lastName1 As String _
        ,contact_Phone1 As String _
        ,contact_Fax1 As String _
        ,contact_Email1 As String _
        ,contact_Mobile1 As String _
        ,firstName2 As String _
        ,lastName2 As String _
        ,contact_Phone2 As String _
        ,contact_Fax2 As String _
        ,contact_Email2 As String _
        ,contact_Mobile2 As String _
        ,firstName3 As String _
        ,lastName3 As String _
        ,contact_Phone3 As String _
        ,contact_Fax3 As String _
        ,contact_Email3 As String _
        ,contact_Mobile3 As String _
        ,openDate As DateTime _
        ,closeDate As DateTime _
        ,distributorID As Long _
        ,forecastNewStoreEstimateType As String _
        ,forecastSimilarStoreID As Long _
        ,forecastNewStorePercent As Double _
        ,forecastStoreForecastPercent As Double _
        ,locationID As Long _
        ,siteType As String _
        ,returnType As String _
        ,performForecast As Integer _
        ,royaltyModel As String _
        ,principalRoyalty As Double _
        ,payNote As Integer _
        ,payFeesInstruction As String _
        ,payAdFundInstruction As String _
        ,includeInStoreSales As Integer _
        ,incldeInPurchaseReports As Integer _
        ,includeInBudgetReports As Integer _
        ,includeInManageReports As Integer _
        ,useGPManager As Integer _
        ,useSpeedOfService As Integer _
        ,openTime As String _
        ,closeTime As String _
        ,openSegment As Integer _
        ,closeSegment As Integer _
        ,storeTitle As String _
        ,storeNumber As String _
        ,kPICOGS As Integer _
        ,defaultAccountLinkID As Long _
        ,gLAssignmentCode As String _
        ,gLCostCentreCode As String _
        ,accSystemID As Long _
        ,purchaseJournal As Byte _
        ,payrollCompanyID As String _
        ,payrollDivisionID As String _
        ,payrollDepartmentID As String _
        ,timeZoneOffsetHours As Double _
        ,languageId As Integer _
        ,quatroID As String _
        ,longDateFormat As String _
        ,shortDateFormat As String _
        ,currentbalance As Double _
        ,isactive As Boolean _
        ,defaultStoreFloat As Decimal _
        ,defaultRegisterFloat As Decimal _
        ,targetStoreFloat As Decimal _
        ,numberOfRegisterFloats As Integer _
        ,orderRouting As String _
        ,cultureID As Long _
        ,webSiteID As Integer _
        ,storeChangeFund As Double _
        ,exportStartDate As DateTime _
        ,defaultStoreTotalFloat As Double _
        ,overTimeThreshold As Double _
        ,overTimeRate As Double _
        ,holidayRate As Double _
        ,taxRate As Double _
        ,dMRRate As Double _
        ,skinId As Short _
        ,vendorID As Long _
        ,gLN As String _
        ,isFeeTaxable As Boolean _
        ,labourZoneTypeID As Integer _
        ,description2 As String _
        ,grossArea As Integer _
        ,sellingArea As Integer _
        ,tempCloseDate As DateTime _
        ,reopenDate As DateTime _
        ,trafficCounterID As Integer _
        ,testMarketID As Integer _
        ,calendarID As Integer? _
        ,viewRightsEntityID As Long _
        ,storeEmail As String _
        ,latitude As Decimal _
        ,longitude As Decimal _
        ,timeZone As String _
        ,aCN As String _
        ,storeIPAddress As String _
        ,liveStatus As Integer _
        ,promotionPathID As Long _
    )

        ' Fields are written directly. No change is reported, _items stays Nothing, and an
        ' overriding setter in a derived class does not run.
        _entityID = entityID 
        ' Strings are immutable, so nothing the caller does to its own variables afterwards can
        ' alter the text held here.
        _entity = entity 
        _entityTypeID = entityTypeID 
        _ownerEntityID = ownerEntityID 
        _address1 = address1 
        _address2 = address2 
        _city = city 
        _state = state 
        _postCode = postCode 
        _country = country 
        _telephone = telephone 
        _fax = fax 
        _mailAddress1 = mailAddress1 
        _mailAddress2 = mailAddress2 
        _mailCity = mailCity 
        _mailState = mailState 
        _mailPostCode = mailPostCode 
        _mailCountry = mailCountry 
        _reportsTo = reportsTo 
        _style = style 
        ' The brackets on [class] only escape the keyword, as they do on the property.
        _class = [class] 
        _status = status 
        _territory = territory 
        _ownership = ownership 
        _areaManager = areaManager 
        _currentPeriod = currentPeriod 
        _currency = currency 
        ' Taken as a Short directly, so an out-of-range Integer fails in the caller's CShort, not
        ' here. Short.MinValue passed in is stored and later reads as missing.
        _taxCode = taxCode 
        _applyTax_Product = applyTax_Product 
        _fiscalYear = fiscalYear 
        _aBN = aBN 
        _legalOwner = legalOwner 
        _firstName = firstName 
        _lastName = lastName 
        _contact_Phone = contact_Phone 
        _contact_Fax = contact_Fax 
        _contact_Email = contact_Email 
        _contact_Mobile = contact_Mobile 
        _firstName1 = firstName1 
        _lastName1 = lastName1 
        _contact_Phone1 = contact_Phone1 
        _contact_Fax1 = contact_Fax1 
        _contact_Email1 = contact_Email1 
        _contact_Mobile1 = contact_Mobile1 
        _firstName2 = firstName2 
        _lastName2 = lastName2 
        _contact_Phone2 = contact_Phone2 
        _contact_Fax2 = contact_Fax2 
        _contact_Email2 = contact_Email2 
        _contact_Mobile2 = contact_Mobile2 
        _firstName3 = firstName3 
        _lastName3 = lastName3 
        _contact_Phone3 = contact_Phone3 
        _contact_Fax3 = contact_Fax3 
        _contact_Email3 = contact_Email3 
        _contact_Mobile3 = contact_Mobile3 
        ' Stored unchanged. No MxConstants.DATETIME_NULL substitution happens here, so a caller
        ' wanting the loaders' "no date" value must pass that constant itself.
        _openDate = openDate 
        _closeDate = closeDate 
        _distributorID = distributorID 
        _forecastNewStoreEstimateType = forecastNewStoreEstimateType 
        _forecastSimilarStoreID = forecastSimilarStoreID 
        _forecastNewStorePercent = forecastNewStorePercent 
        _forecastStoreForecastPercent = forecastStoreForecastPercent 
        _locationID = locationID 
        _siteType = siteType 
        _returnType = returnType 
        _performForecast = performForecast 
        _royaltyModel = royaltyModel 
        _principalRoyalty = principalRoyalty 
        _payNote = payNote 
        _payFeesInstruction = payFeesInstruction 
        _payAdFundInstruction = payAdFundInstruction 
        _includeInStoreSales = includeInStoreSales 
        _incldeInPurchaseReports = incldeInPurchaseReports 
        _includeInBudgetReports = includeInBudgetReports 
        _includeInManageReports = includeInManageReports 
        _useGPManager = useGPManager 
        _useSpeedOfService = useSpeedOfService 
        _openTime = openTime 
        _closeTime = closeTime 
        _openSegment = openSegment 
        _closeSegment = closeSegment 
        _storeTitle = storeTitle 
        _storeNumber = storeNumber 
        _kPICOGS = kPICOGS 
        _defaultAccountLinkID = defaultAccountLinkID 
        _gLAssignmentCode = gLAssignmentCode 
        _gLCostCentreCode = gLCostCentreCode 
        _accSystemID = accSystemID 
        ' A Byte passed straight through. Any value above 255 fails in the caller's conversion
        ' before this constructor runs.
        _purchaseJournal = purchaseJournal 
        _payrollCompanyID = payrollCompanyID 
        _payrollDivisionID = payrollDivisionID 
        _payrollDepartmentID = payrollDepartmentID 
        _timeZoneOffsetHours = timeZoneOffsetHours 
        _languageId = languageId 
        _quatroID = quatroID 
        _longDateFormat = longDateFormat 
        _shortDateFormat = shortDateFormat 
        _currentbalance = currentbalance 
        ' A Boolean argument, so there is no way to pass "missing" here either.
        _isactive = isactive 
        ' The Decimal keeps its scale, so 10.0 and 10.00 passed here stay distinct in formatting
        ' even though the setter would treat them as equal.
        _defaultStoreFloat = defaultStoreFloat 
        _defaultRegisterFloat = defaultRegisterFloat 
        _targetStoreFloat = targetStoreFloat 
        _numberOfRegisterFloats = numberOfRegisterFloats 
        _orderRouting = orderRouting 
        _cultureID = cultureID 
        _webSiteID = webSiteID 
        _storeChangeFund = storeChangeFund 
        _exportStartDate = exportStartDate 
        _defaultStoreTotalFloat = defaultStoreTotalFloat 
        ' These replace the field initializers. Passing 0 here stores 0, not the default 40.
        _overTimeThreshold = overTimeThreshold 
        _overTimeRate = overTimeRate 
        _holidayRate = holidayRate 
        _taxRate = taxRate 
        _dMRRate = dMRRate 
        _skinId = skinId 
        _vendorID = vendorID 
        _gLN = gLN 
        _isFeeTaxable = isFeeTaxable 
        _labourZoneTypeID = labourZoneTypeID 
        _description2 = description2 
        _grossArea = grossArea 
        _sellingArea = sellingArea 
        _tempCloseDate = tempCloseDate 
        _reopenDate = reopenDate 
        _trafficCounterID = trafficCounterID 
        _testMarketID = testMarketID 
        ' Nothing is accepted and stored as "no calendar".
        _calendarID = calendarID 
        _viewRightsEntityID = viewRightsEntityID 
        _storeEmail = storeEmail 
        _latitude = latitude 
        _longitude = longitude 
        _timeZone = timeZone 
        _aCN = aCN 
        _storeIPAddress = storeIPAddress 
        ' Any Integer, including Integer.MinValue, is stored. Only the loaders and Empty fall back
        ' to 0.
        _liveStatus = liveStatus 
        ' The last assignment. _items is still Nothing when this constructor returns, so the first
        ' read of Items builds it from these values.
        _promotionPathID = promotionPathID 

    End Sub


    ''' <summary>
    ''' Loads from a DataRow. Each read names a column and the value to use in its place. Strings
    ''' fall back to Nothing here, whereas the dictionary loader falls back to String.Empty. The
    ''' same missing column therefore gives different values depending on the source, and
    ''' String.Equals treats the two as different. No setter runs, so nothing is reported.
    ''' </summary>
    Public Sub New(row as DataRow)
        ' Long.MinValue, not 0, so a stored 0 and a missing EntityID stay distinguishable.
        _entityID = DataHelper.TryGetValueFromRow(row,  "EntityID", Long.MinValue)
        ' CType(Nothing, String) rather than a bare Nothing. Nothing alone carries no type for the
        ' call to match, and under Option Strict the result must already be a String to go into
        ' the field. CByte(0), 40.0 and CType(Nothing, Integer?) below serve the same purpose for
        ' their fields.
        _entity = DataHelper.TryGetValueFromRow(row,  "Entity", CType(Nothing, String))
        ' Same Long.MinValue fallback as EntityID. Each field is read on its own, so one missing
        ' column affects only its own field.
        _entityTypeID = DataHelper.TryGetValueFromRow(row,  "EntityTypeID", Long.MinValue)
        _ownerEntityID = DataHelper.TryGetValueFromRow(row,  "OwnerEntityID", Long.MinValue)
        _address1 = DataHelper.TryGetValueFromRow(row,  "Address1", CType(Nothing, String))
        _address2 = DataHelper.TryGetValueFromRow(row,  "Address2", CType(Nothing, String))
        _city = DataHelper.TryGetValueFromRow(row,  "City", CType(Nothing, String))
        _state = DataHelper.TryGetValueFromRow(row,  "State", CType(Nothing, String))
        _postCode = DataHelper.TryGetValueFromRow(row,  "PostCode", CType(Nothing, String))
        _country = DataHelper.TryGetValueFromRow(row,  "Country", CType(Nothing, String))
        _telephone = DataHelper.TryGetValueFromRow(row,  "Telephone", CType(Nothing, String))
        _fax = DataHelper.TryGetValueFromRow(row,  "Fax", CType(Nothing, String))
        _mailAddress1 = DataHelper.TryGetValueFromRow(row,  "MailAddress1", CType(Nothing, String))
        _mailAddress2 = DataHelper.TryGetValueFromRow(row,  "MailAddress2", CType(Nothing, String))
        _mailCity = DataHelper.TryGetValueFromRow(row,  "MailCity", CType(Nothing, String))
        _mailState = DataHelper.TryGetValueFromRow(row,  "MailState", CType(Nothing, String))
        _mailPostCode = DataHelper.TryGetValueFromRow(row,  "MailPostCode", CType(Nothing, String))
        _mailCountry = DataHelper.TryGetValueFromRow(row,  "MailCountry", CType(Nothing, String))
        _reportsTo = DataHelper.TryGetValueFromRow(row,  "ReportsTo", Long.MinValue)
        _style = DataHelper.TryGetValueFromRow(row,  "Style", CType(Nothing, String))
        ' Column "Class" without brackets, matching the property name, the Items key and the
        ' PropertyInformation lookup.
        _class = DataHelper.TryGetValueFromRow(row,  "Class", CType(Nothing, String))
        _status = DataHelper.TryGetValueFromRow(row,  "Status", CType(Nothing, String))
        _territory = DataHelper.TryGetValueFromRow(row,  "Territory", CType(Nothing, String))
        _ownership = DataHelper.TryGetValueFromRow(row,  "Ownership", CType(Nothing, String))
        _areaManager = DataHelper.TryGetValueFromRow(row,  "AreaManager", CType(Nothing, String))
        _currentPeriod = DataHelper.TryGetValueFromRow(row,  "CurrentPeriod", Long.MinValue)
        _currency = DataHelper.TryGetValueFromRow(row,  "Currency", Long.MinValue)
        ' Short.MinValue, not Integer.MinValue, so the fallback already has the field's Short
        ' type.
        _taxCode = DataHelper.TryGetValueFromRow(row,  "TaxCode", Short.MinValue)
        ' An Integer.MinValue fallback. A missing ApplyTax_Product is therefore non-zero.
        _applyTax_Product = DataHelper.TryGetValueFromRow(row,  "ApplyTax_Product", Integer.MinValue)
        _fiscalYear = DataHelper.TryGetValueFromRow(row,  "FiscalYear", Long.MinValue)
        _aBN = DataHelper.TryGetValueFromRow(row,  "ABN", CType(Nothing, String))
        _legalOwner = DataHelper.TryGetValueFromRow(row,  "LegalOwner", CType(Nothing, String))
        _firstName = DataHelper.TryGetValueFromRow(row,  "FirstName", CType(Nothing, String))
        _lastName = DataHelper.TryGetValueFromRow(row,  "LastName", CType(Nothing, String))
        _contact_Phone = DataHelper.TryGetValueFromRow(row,  "Contact_Phone", CType(Nothing, String))
        _contact_Fax = DataHelper.TryGetValueFromRow(row,  "Contact_Fax", CType(Nothing, String))
        _contact_Email = DataHelper.TryGetValueFromRow(row,  "Contact_Email", CType(Nothing, String))
        _contact_Mobile = DataHelper.TryGetValueFromRow(row,  "Contact_Mobile", CType(Nothing, String))
        _firstName1 = DataHelper.TryGetValueFromRow(row,  "FirstName1", CType(Nothing, String))
        _lastName1 = DataHelper.TryGetValueFromRow(row,  "LastName1", CType(Nothing, String))
        _contact_Phone1 = DataHelper.TryGetValueFromRow(row,  "Contact_Phone1", CType(Nothing, String))
        _contact_Fax1 = DataHelper.TryGetValueFromRow(row,  "Contact_Fax1", CType(Nothing, String))
        _contact_Email1 = DataHelper.TryGetValueFromRow(row,  "Contact_Email1", CType(Nothing, String))
        _contact_Mobile1 = DataHelper.TryGetValueFromRow(row,  "Contact_Mobile1", CType(Nothing, String))
        _firstName2 = DataHelper.TryGetValueFromRow(row,  "FirstName2", CType(Nothing, String))
        _lastName2 = DataHelper.TryGetValueFromRow(row,  "LastName2", CType(Nothing, String))
        _contact_Phone2 = DataHelper.TryGetValueFromRow(row,  "Contact_Phone2", CType(Nothing, String))
        _contact_Fax2 = DataHelper.TryGetValueFromRow(row,  "Contact_Fax2", CType(Nothing, String))
        _contact_Email2 = DataHelper.TryGetValueFromRow(row,  "Contact_Email2", CType(Nothing, String))
        _contact_Mobile2 = DataHelper.TryGetValueFromRow(row,  "Contact_Mobile2", CType(Nothing, String))
        _firstName3 = DataHelper.TryGetValueFromRow(row,  "FirstName3", CType(Nothing, String))
        _lastName3 = DataHelper.TryGetValueFromRow(row,  "LastName3", CType(Nothing, String))
        _contact_Phone3 = DataHelper.TryGetValueFromRow(row,  "Contact_Phone3", CType(Nothing, String))
        _contact_Fax3 = DataHelper.TryGetValueFromRow(row,  "Contact_Fax3", CType(Nothing, String))
        _contact_Email3 = DataHelper.TryGetValueFromRow(row,  "Contact_Email3", CType(Nothing, String))
        _contact_Mobile3 = DataHelper.TryGetValueFromRow(row,  "Contact_Mobile3", CType(Nothing, String))
        ' Dates fall back to MxConstants.DATETIME_NULL, the same constant Empty uses, so one
        ' comparison covers both.
        _openDate = DataHelper.TryGetValueFromRow(row,  "OpenDate", MxConstants.DATETIME_NULL)
        _closeDate = DataHelper.TryGetValueFromRow(row,  "CloseDate", MxConstants.DATETIME_NULL)
        _distributorID = DataHelper.TryGetValueFromRow(row,  "DistributorID", Long.MinValue)
        _forecastNewStoreEstimateType = DataHelper.TryGetValueFromRow(row,  "ForecastNewStoreEstimateType", CType(Nothing, String))
        _forecastSimilarStoreID = DataHelper.TryGetValueFromRow(row,  "ForecastSimilarStoreID", Long.MinValue)
        ' Percents fall back to Double.MinValue, not 0, because 0 percent is a meaningful setting.
        _forecastNewStorePercent = DataHelper.TryGetValueFromRow(row,  "ForecastNewStorePercent", Double.MinValue)
        _forecastStoreForecastPercent = DataHelper.TryGetValueFromRow(row,  "ForecastStoreForecastPercent", Double.MinValue)
        _locationID = DataHelper.TryGetValueFromRow(row,  "LocationID", Long.MinValue)
        _siteType = DataHelper.TryGetValueFromRow(row,  "SiteType", CType(Nothing, String))
        _returnType = DataHelper.TryGetValueFromRow(row,  "ReturnType", CType(Nothing, String))
        _performForecast = DataHelper.TryGetValueFromRow(row,  "PerformForecast", Integer.MinValue)
        _royaltyModel = DataHelper.TryGetValueFromRow(row,  "RoyaltyModel", CType(Nothing, String))
        _principalRoyalty = DataHelper.TryGetValueFromRow(row,  "PrincipalRoyalty", Double.MinValue)
        _payNote = DataHelper.TryGetValueFromRow(row,  "PayNote", Integer.MinValue)
        _payFeesInstruction = DataHelper.TryGetValueFromRow(row,  "PayFeesInstruction", CType(Nothing, String))
        _payAdFundInstruction = DataHelper.TryGetValueFromRow(row,  "PayAdFundInstruction", CType(Nothing, String))
        _includeInStoreSales = DataHelper.TryGetValueFromRow(row,  "IncludeInStoreSales", Integer.MinValue)
        _incldeInPurchaseReports = DataHelper.TryGetValueFromRow(row,  "IncldeInPurchaseReports", Integer.MinValue)
        _includeInBudgetReports = DataHelper.TryGetValueFromRow(row,  "IncludeInBudgetReports", Integer.MinValue)
        _includeInManageReports = DataHelper.TryGetValueFromRow(row,  "IncludeInManageReports", Integer.MinValue)
        _useGPManager = DataHelper.TryGetValueFromRow(row,  "UseGPManager", Integer.MinValue)
        _useSpeedOfService = DataHelper.TryGetValueFromRow(row,  "UseSpeedOfService", Integer.MinValue)
        _openTime = DataHelper.TryGetValueFromRow(row,  "OpenTime", CType(Nothing, String))
        _closeTime = DataHelper.TryGetValueFromRow(row,  "CloseTime", CType(Nothing, String))
        _openSegment = DataHelper.TryGetValueFromRow(row,  "OpenSegment", Integer.MinValue)
        _closeSegment = DataHelper.TryGetValueFromRow(row,  "CloseSegment", Integer.MinValue)
        _storeTitle = DataHelper.TryGetValueFromRow(row,  "StoreTitle", CType(Nothing, String))
        _storeNumber = DataHelper.TryGetValueFromRow(row,  "StoreNumber", CType(Nothing, String))
        _kPICOGS = DataHelper.TryGetValueFromRow(row,  "KPICOGS", Integer.MinValue)
        _defaultAccountLinkID = DataHelper.TryGetValueFromRow(row,  "DefaultAccountLinkID", Long.MinValue)
        _gLAssignmentCode = DataHelper.TryGetValueFromRow(row,  "GLAssignmentCode", CType(Nothing, String))
        _gLCostCentreCode = DataHelper.TryGetValueFromRow(row,  "GLCostCentreCode", CType(Nothing, String))
        _accSystemID = DataHelper.TryGetValueFromRow(row,  "AccSystemID", Long.MinValue)
        ' CByte(0) keeps the fallback typed as Byte. A plain 0 is an Integer.
        _purchaseJournal = DataHelper.TryGetValueFromRow(row,  "PurchaseJournal", CByte(0))
        _payrollCompanyID = DataHelper.TryGetValueFromRow(row,  "PayrollCompanyID", CType(Nothing, String))
        _payrollDivisionID = DataHelper.TryGetValueFromRow(row,  "PayrollDivisionID", CType(Nothing, String))
        _payrollDepartmentID = DataHelper.TryGetValueFromRow(row,  "PayrollDepartmentID", CType(Nothing, String))
        _timeZoneOffsetHours = DataHelper.TryGetValueFromRow(row,  "TimeZoneOffsetHours", Double.MinValue)
        _languageId = DataHelper.TryGetValueFromRow(row,  "LanguageId", Integer.MinValue)
        _quatroID = DataHelper.TryGetValueFromRow(row,  "QuatroID", CType(Nothing, String))
        _longDateFormat = DataHelper.TryGetValueFromRow(row,  "LongDateFormat", CType(Nothing, String))
        _shortDateFormat = DataHelper.TryGetValueFromRow(row,  "ShortDateFormat", CType(Nothing, String))
        ' Column names here are the property names, including the lower-case currentbalance and
        ' isactive. They must match the source's column names.
        _currentbalance = DataHelper.TryGetValueFromRow(row,  "currentbalance", Double.MinValue)
        ' A missing flag becomes False.
        _isactive = DataHelper.TryGetValueFromRow(row,  "isactive", False)
        ' Float amounts fall back to Decimal.MinValue. Any arithmetic on an unchecked missing
        ' float throws OverflowException.
        _defaultStoreFloat = DataHelper.TryGetValueFromRow(row,  "DefaultStoreFloat", Decimal.MinValue)
        _defaultRegisterFloat = DataHelper.TryGetValueFromRow(row,  "DefaultRegisterFloat", Decimal.MinValue)
        _targetStoreFloat = DataHelper.TryGetValueFromRow(row,  "TargetStoreFloat", Decimal.MinValue)
        _numberOfRegisterFloats = DataHelper.TryGetValueFromRow(row,  "NumberOfRegisterFloats", Integer.MinValue)
        _orderRouting = DataHelper.TryGetValueFromRow(row,  "OrderRouting", CType(Nothing, String))
        _cultureID = DataHelper.TryGetValueFromRow(row,  "CultureID", Long.MinValue)
        _webSiteID = DataHelper.TryGetValueFromRow(row,  "WebSiteID", Integer.MinValue)
        _storeChangeFund = DataHelper.TryGetValueFromRow(row,  "StoreChangeFund", Double.MinValue)
        _exportStartDate = DataHelper.TryGetValueFromRow(row,  "ExportStartDate", MxConstants.DATETIME_NULL)
        _defaultStoreTotalFloat = DataHelper.TryGetValueFromRow(row,  "DefaultStoreTotalFloat", Double.MinValue)
        ' 40.0 rather than 40 keeps the fallback a Double. These rates fall back to working
        ' defaults, matching the field initializers.
        _overTimeThreshold = DataHelper.TryGetValueFromRow(row,  "OverTimeThreshold", 40.0)
        _overTimeRate = DataHelper.TryGetValueFromRow(row,  "OverTimeRate", 1.5)
        _holidayRate = DataHelper.TryGetValueFromRow(row,  "HolidayRate", 2.0)
        _taxRate = DataHelper.TryGetValueFromRow(row,  "TaxRate", 0.0)
        _dMRRate = DataHelper.TryGetValueFromRow(row,  "DMRRate", 0.05)
        ' Short.MinValue, as for TaxCode, keeping the fallback typed as Short.
        _skinId = DataHelper.TryGetValueFromRow(row,  "SkinId", Short.MinValue)
        _vendorID = DataHelper.TryGetValueFromRow(row,  "VendorID", Long.MinValue)
        _gLN = DataHelper.TryGetValueFromRow(row,  "GLN", CType(Nothing, String))
        ' A False fallback, the same as isactive. A missing IsFeeTaxable cannot be told from a
        ' stored False.
        _isFeeTaxable = DataHelper.TryGetValueFromRow(row,  "IsFeeTaxable", False)
        _labourZoneTypeID = DataHelper.TryGetValueFromRow(row,  "LabourZoneTypeID", Integer.MinValue)
        _description2 = DataHelper.TryGetValueFromRow(row,  "Description2", CType(Nothing, String))
        _grossArea = DataHelper.TryGetValueFromRow(row,  "GrossArea", Integer.MinValue)
        _sellingArea = DataHelper.TryGetValueFromRow(row,  "SellingArea", Integer.MinValue)
        _tempCloseDate = DataHelper.TryGetValueFromRow(row,  "TempCloseDate", MxConstants.DATETIME_NULL)
        _reopenDate = DataHelper.TryGetValueFromRow(row,  "ReopenDate", MxConstants.DATETIME_NULL)
        _trafficCounterID = DataHelper.TryGetValueFromRow(row,  "TrafficCounterID", Integer.MinValue)
        _testMarketID = DataHelper.TryGetValueFromRow(row,  "TestMarketID", Integer.MinValue)
        ' Falls back to an empty Integer?, so a missing CalendarID is Nothing rather than a
        ' sentinel.
        _calendarID = DataHelper.TryGetValueFromRow(row,  "CalendarID", CType(Nothing, Integer?))
        _viewRightsEntityID = DataHelper.TryGetValueFromRow(row,  "ViewRightsEntityID", Long.MinValue)
        _storeEmail = DataHelper.TryGetValueFromRow(row,  "StoreEmail", CType(Nothing, String))
        ' Coordinates fall back to Decimal.MinValue, far outside any real latitude or longitude.
        _latitude = DataHelper.TryGetValueFromRow(row,  "Latitude", Decimal.MinValue)
        _longitude = DataHelper.TryGetValueFromRow(row,  "Longitude", Decimal.MinValue)
        _timeZone = DataHelper.TryGetValueFromRow(row,  "TimeZone", CType(Nothing, String))
        _aCN = DataHelper.TryGetValueFromRow(row,  "ACN", CType(Nothing, String))
        _storeIPAddress = DataHelper.TryGetValueFromRow(row,  "StoreIPAddress", CType(Nothing, String))
        ' The Integer literal 0, not Integer.MinValue, is LiveStatus's fallback.
        _liveStatus = DataHelper.TryGetValueFromRow(row,  "LiveStatus", 0)
        ' The last read. The row is only read, and nothing is reported.
        _promotionPathID = DataHelper.TryGetValueFromRow(row,  "PromotionPathID", Long.MinValue)
    End Sub

    ''' <summary>
    ''' This overload closes the reader once one record has been read. Loading several rows from one
    ''' reader needs New(reader, False) inside the loop.
    ''' </summary>
    Public Sub New(reader as IDataReader)
        ' Passes True, so the caller gives up the reader with this call.
        Me.New(reader, True)
    End Sub 

    ''' <summary>
    ''' Reads only the current record. Nothing here calls Read, so the caller must already have
    ''' advanced the reader onto a row. With closeAfterRead False, the reader stays open and remains
    ''' the caller's to close.
    ''' </summary>
    Public Sub New(reader as IDataReader, closeAfterRead as Boolean)
        ' Each read passes a column name, not an ordinal, so the order of columns in the result
        ' set does not decide which field gets which value.
        _entityID = DataHelper.TryGetValueFromReader(reader,  "EntityID", Long.MinValue)
        ' Same columns and fallbacks as the DataRow loader. The two lists must stay identical, or
        ' an entity's values depend on which loader built it.
        _entity = DataHelper.TryGetValueFromReader(reader,  "Entity", CType(Nothing, String))
        _entityTypeID = DataHelper.TryGetValueFromReader(reader,  "EntityTypeID", Long.MinValue)
        _ownerEntityID = DataHelper.TryGetValueFromReader(reader,  "OwnerEntityID", Long.MinValue)
        _address1 = DataHelper.TryGetValueFromReader(reader,  "Address1", CType(Nothing, String))
        _address2 = DataHelper.TryGetValueFromReader(reader,  "Address2", CType(Nothing, String))
        _city = DataHelper.TryGetValueFromReader(reader,  "City", CType(Nothing, String))
        _state = DataHelper.TryGetValueFromReader(reader,  "State", CType(Nothing, String))
        _postCode = DataHelper.TryGetValueFromReader(reader,  "PostCode", CType(Nothing, String))
        _country = DataHelper.TryGetValueFromReader(reader,  "Country", CType(Nothing, String))
        _telephone = DataHelper.TryGetValueFromReader(reader,  "Telephone", CType(Nothing, String))
        _fax = DataHelper.TryGetValueFromReader(reader,  "Fax", CType(Nothing, String))
        _mailAddress1 = DataHelper.TryGetValueFromReader(reader,  "MailAddress1", CType(Nothing, String))
        _mailAddress2 = DataHelper.TryGetValueFromReader(reader,  "MailAddress2", CType(Nothing, String))
        _mailCity = DataHelper.TryGetValueFromReader(reader,  "MailCity", CType(Nothing, String))
        _mailState = DataHelper.TryGetValueFromReader(reader,  "MailState", CType(Nothing, String))
        _mailPostCode = DataHelper.TryGetValueFromReader(reader,  "MailPostCode", CType(Nothing, String))
        _mailCountry = DataHelper.TryGetValueFromReader(reader,  "MailCountry", CType(Nothing, String))
        _reportsTo = DataHelper.TryGetValueFromReader(reader,  "ReportsTo", Long.MinValue)
        _style = DataHelper.TryGetValueFromReader(reader,  "Style", CType(Nothing, String))
        _class = DataHelper.TryGetValueFromReader(reader,  "Class", CType(Nothing, String))
        _status = DataHelper.TryGetValueFromReader(reader,  "Status", CType(Nothing, String))
        _territory = DataHelper.TryGetValueFromReader(reader,  "Territory", CType(Nothing, String))
        _ownership = DataHelper.TryGetValueFromReader(reader,  "Ownership", CType(Nothing, String))
        _areaManager = DataHelper.TryGetValueFromReader(reader,  "AreaManager", CType(Nothing, String))
        _currentPeriod = DataHelper.TryGetValueFromReader(reader,  "CurrentPeriod", Long.MinValue)
        _currency = DataHelper.TryGetValueFromReader(reader,  "Currency", Long.MinValue)
        ' Short.MinValue fallback, matching the row loader.
        _taxCode = DataHelper.TryGetValueFromReader(reader,  "TaxCode", Short.MinValue)
        _applyTax_Product = DataHelper.TryGetValueFromReader(reader,  "ApplyTax_Product", Integer.MinValue)
        _fiscalYear = DataHelper.TryGetValueFromReader(reader,  "FiscalYear", Long.MinValue)
        _aBN = DataHelper.TryGetValueFromReader(reader,  "ABN", CType(Nothing, String))
        _legalOwner = DataHelper.TryGetValueFromReader(reader,  "LegalOwner", CType(Nothing, String))
        _firstName = DataHelper.TryGetValueFromReader(reader,  "FirstName", CType(Nothing, String))
        _lastName = DataHelper.TryGetValueFromReader(reader,  "LastName", CType(Nothing, String))
        _contact_Phone = DataHelper.TryGetValueFromReader(reader,  "Contact_Phone", CType(Nothing, String))
        _contact_Fax = DataHelper.TryGetValueFromReader(reader,  "Contact_Fax", CType(Nothing, String))
        _contact_Email = DataHelper.TryGetValueFromReader(reader,  "Contact_Email", CType(Nothing, String))
        _contact_Mobile = DataHelper.TryGetValueFromReader(reader,  "Contact_Mobile", CType(Nothing, String))
        _firstName1 = DataHelper.TryGetValueFromReader(reader,  "FirstName1", CType(Nothing, String))
        _lastName1 = DataHelper.TryGetValueFromReader(reader,  "LastName1", CType(Nothing, String))
        _contact_Phone1 = DataHelper.TryGetValueFromReader(reader,  "Contact_Phone1", CType(Nothing, String))
        _contact_Fax1 = DataHelper.TryGetValueFromReader(reader,  "Contact_Fax1", CType(Nothing, String))
        _contact_Email1 = DataHelper.TryGetValueFromReader(reader,  "Contact_Email1", CType(Nothing, String))
        _contact_Mobile1 = DataHelper.TryGetValueFromReader(reader,  "Contact_Mobile1", CType(Nothing, String))
        _firstName2 = DataHelper.TryGetValueFromReader(reader,  "FirstName2", CType(Nothing, String))
        _lastName2 = DataHelper.TryGetValueFromReader(reader,  "LastName2", CType(Nothing, String))
        _contact_Phone2 = DataHelper.TryGetValueFromReader(reader,  "Contact_Phone2", CType(Nothing, String))
        _contact_Fax2 = DataHelper.TryGetValueFromReader(reader,  "Contact_Fax2", CType(Nothing, String))
        _contact_Email2 = DataHelper.TryGetValueFromReader(reader,  "Contact_Email2", CType(Nothing, String))
        _contact_Mobile2 = DataHelper.TryGetValueFromReader(reader,  "Contact_Mobile2", CType(Nothing, String))
        _firstName3 = DataHelper.TryGetValueFromReader(reader,  "FirstName3", CType(Nothing, String))
        _lastName3 = DataHelper.TryGetValueFromReader(reader,  "LastName3", CType(Nothing, String))
        _contact_Phone3 = DataHelper.TryGetValueFromReader(reader,  "Contact_Phone3", CType(Nothing, String))
        _contact_Fax3 = DataHelper.TryGetValueFromReader(reader,  "Contact_Fax3", CType(Nothing, String))
        _contact_Email3 = DataHelper.TryGetValueFromReader(reader,  "Contact_Email3", CType(Nothing, String))
        _contact_Mobile3 = DataHelper.TryGetValueFromReader(reader,  "Contact_Mobile3", CType(Nothing, String))
        _openDate = DataHelper.TryGetValueFromReader(reader,  "OpenDate", MxConstants.DATETIME_NULL)
        _closeDate = DataHelper.TryGetValueFromReader(reader,  "CloseDate", MxConstants.DATETIME_NULL)
        _distributorID = DataHelper.TryGetValueFromReader(reader,  "DistributorID", Long.MinValue)
        _forecastNewStoreEstimateType = DataHelper.TryGetValueFromReader(reader,  "ForecastNewStoreEstimateType", CType(Nothing, String))
        _forecastSimilarStoreID = DataHelper.TryGetValueFromReader(reader,  "ForecastSimilarStoreID", Long.MinValue)
        _forecastNewStorePercent = DataHelper.TryGetValueFromReader(reader,  "ForecastNewStorePercent", Double.MinValue)
        _forecastStoreForecastPercent = DataHelper.TryGetValueFromReader(reader,  "ForecastStoreForecastPercent", Double.MinValue)
        _locationID = DataHelper.TryGetValueFromReader(reader,  "LocationID", Long.MinValue)
        _siteType = DataHelper.TryGetValueFromReader(reader,  "SiteType", CType(Nothing, String))
        _returnType = DataHelper.TryGetValueFromReader(reader,  "ReturnType", CType(Nothing, String))
        _performForecast = DataHelper.TryGetValueFromReader(reader,  "PerformForecast", Integer.MinValue)
        _royaltyModel = DataHelper.TryGetValueFromReader(reader,  "RoyaltyModel", CType(Nothing, String))
        _principalRoyalty = DataHelper.TryGetValueFromReader(reader,  "PrincipalRoyalty", Double.MinValue)
        _payNote = DataHelper.TryGetValueFromReader(reader,  "PayNote", Integer.MinValue)
        _payFeesInstruction = DataHelper.TryGetValueFromReader(reader,  "PayFeesInstruction", CType(Nothing, String))
        _payAdFundInstruction = DataHelper.TryGetValueFromReader(reader,  "PayAdFundInstruction", CType(Nothing, String))
        _includeInStoreSales = DataHelper.TryGetValueFromReader(reader,  "IncludeInStoreSales", Integer.MinValue)
        _incldeInPurchaseReports = DataHelper.TryGetValueFromReader(reader,  "IncldeInPurchaseReports", Integer.MinValue)
        _includeInBudgetReports = DataHelper.TryGetValueFromReader(reader,  "IncludeInBudgetReports", Integer.MinValue)
        _includeInManageReports = DataHelper.TryGetValueFromReader(reader,  "IncludeInManageReports", Integer.MinValue)
        _useGPManager = DataHelper.TryGetValueFromReader(reader,  "UseGPManager", Integer.MinValue)
        _useSpeedOfService = DataHelper.TryGetValueFromReader(reader,  "UseSpeedOfService", Integer.MinValue)
        _openTime = DataHelper.TryGetValueFromReader(reader,  "OpenTime", CType(Nothing, String))
        _closeTime = DataHelper.TryGetValueFromReader(reader,  "CloseTime", CType(Nothing, String))
        _openSegment = DataHelper.TryGetValueFromReader(reader,  "OpenSegment", Integer.MinValue)
        _closeSegment = DataHelper.TryGetValueFromReader(reader,  "CloseSegment", Integer.MinValue)
        _storeTitle = DataHelper.TryGetValueFromReader(reader,  "StoreTitle", CType(Nothing, String))
        _storeNumber = DataHelper.TryGetValueFromReader(reader,  "StoreNumber", CType(Nothing, String))
        _kPICOGS = DataHelper.TryGetValueFromReader(reader,  "KPICOGS", Integer.MinValue)
        _defaultAccountLinkID = DataHelper.TryGetValueFromReader(reader,  "DefaultAccountLinkID", Long.MinValue)
        _gLAssignmentCode = DataHelper.TryGetValueFromReader(reader,  "GLAssignmentCode", CType(Nothing, String))
        _gLCostCentreCode = DataHelper.TryGetValueFromReader(reader,  "GLCostCentreCode", CType(Nothing, String))
        _accSystemID = DataHelper.TryGetValueFromReader(reader,  "AccSystemID", Long.MinValue)
        ' CByte(0), as in the row loader. A missing PurchaseJournal is 0 here too.
        _purchaseJournal = DataHelper.TryGetValueFromReader(reader,  "PurchaseJournal", CByte(0))
        _payrollCompanyID = DataHelper.TryGetValueFromReader(reader,  "PayrollCompanyID", CType(Nothing, String))
        _payrollDivisionID = DataHelper.TryGetValueFromReader(reader,  "PayrollDivisionID", CType(Nothing, String))
        _payrollDepartmentID = DataHelper.TryGetValueFromReader(reader,  "PayrollDepartmentID", CType(Nothing, String))
        _timeZoneOffsetHours = DataHelper.TryGetValueFromReader(reader,  "TimeZoneOffsetHours", Double.MinValue)
        _languageId = DataHelper.TryGetValueFromReader(reader,  "LanguageId", Integer.MinValue)
        _quatroID = DataHelper.TryGetValueFromReader(reader,  "QuatroID", CType(Nothing, String))
        _longDateFormat = DataHelper.TryGetValueFromReader(reader,  "LongDateFormat", CType(Nothing, String))
        _shortDateFormat = DataHelper.TryGetValueFromReader(reader,  "ShortDateFormat", CType(Nothing, String))
        _currentbalance = DataHelper.TryGetValueFromReader(reader,  "currentbalance", Double.MinValue)
        _isactive = DataHelper.TryGetValueFromReader(reader,  "isactive", False)
        _defaultStoreFloat = DataHelper.TryGetValueFromReader(reader,  "DefaultStoreFloat", Decimal.MinValue)
        _defaultRegisterFloat = DataHelper.TryGetValueFromReader(reader,  "DefaultRegisterFloat", Decimal.MinValue)
        _targetStoreFloat = DataHelper.TryGetValueFromReader(reader,  "TargetStoreFloat", Decimal.MinValue)
        _numberOfRegisterFloats = DataHelper.TryGetValueFromReader(reader,  "NumberOfRegisterFloats", Integer.MinValue)
        _orderRouting = DataHelper.TryGetValueFromReader(reader,  "OrderRouting", CType(Nothing, String))
        _cultureID = DataHelper.TryGetValueFromReader(reader,  "CultureID", Long.MinValue)
        _webSiteID = DataHelper.TryGetValueFromReader(reader,  "WebSiteID", Integer.MinValue)
        _storeChangeFund = DataHelper.TryGetValueFromReader(reader,  "StoreChangeFund", Double.MinValue)
        _exportStartDate = DataHelper.TryGetValueFromReader(reader,  "ExportStartDate", MxConstants.DATETIME_NULL)
        _defaultStoreTotalFloat = DataHelper.TryGetValueFromReader(reader,  "DefaultStoreTotalFloat", Double.MinValue)
        ' The same five working rate fallbacks as the row loader and the field initializers.
        _overTimeThreshold = DataHelper.TryGetValueFromReader(reader,  "OverTimeThreshold", 40.0)
        _overTimeRate = DataHelper.TryGetValueFromReader(reader,  "OverTimeRate", 1.5)
        _holidayRate = DataHelper.TryGetValueFromReader(reader,  "HolidayRate", 2.0)
        _taxRate = DataHelper.TryGetValueFromReader(reader,  "TaxRate", 0.0)
        _dMRRate = DataHelper.TryGetValueFromReader(reader,  "DMRRate", 0.05)
        _skinId = DataHelper.TryGetValueFromReader(reader,  "SkinId", Short.MinValue)
        _vendorID = DataHelper.TryGetValueFromReader(reader,  "VendorID", Long.MinValue)
        _gLN = DataHelper.TryGetValueFromReader(reader,  "GLN", CType(Nothing, String))
        _isFeeTaxable = DataHelper.TryGetValueFromReader(reader,  "IsFeeTaxable", False)
        _labourZoneTypeID = DataHelper.TryGetValueFromReader(reader,  "LabourZoneTypeID", Integer.MinValue)
        _description2 = DataHelper.TryGetValueFromReader(reader,  "Description2", CType(Nothing, String))
        _grossArea = DataHelper.TryGetValueFromReader(reader,  "GrossArea", Integer.MinValue)
        _sellingArea = DataHelper.TryGetValueFromReader(reader,  "SellingArea", Integer.MinValue)
        _tempCloseDate = DataHelper.TryGetValueFromReader(reader,  "TempCloseDate", MxConstants.DATETIME_NULL)
        _reopenDate = DataHelper.TryGetValueFromReader(reader,  "ReopenDate", MxConstants.DATETIME_NULL)
        _trafficCounterID = DataHelper.TryGetValueFromReader(reader,  "TrafficCounterID", Integer.MinValue)
        _testMarketID = DataHelper.TryGetValueFromReader(reader,  "TestMarketID", Integer.MinValue)
        ' Nothing for a missing calendar, as in the row loader.
        _calendarID = DataHelper.TryGetValueFromReader(reader,  "CalendarID", CType(Nothing, Integer?))
        _viewRightsEntityID = DataHelper.TryGetValueFromReader(reader,  "ViewRightsEntityID", Long.MinValue)
        _storeEmail = DataHelper.TryGetValueFromReader(reader,  "StoreEmail", CType(Nothing, String))
        _latitude = DataHelper.TryGetValueFromReader(reader,  "Latitude", Decimal.MinValue)
        _longitude = DataHelper.TryGetValueFromReader(reader,  "Longitude", Decimal.MinValue)
        _timeZone = DataHelper.TryGetValueFromReader(reader,  "TimeZone", CType(Nothing, String))
        _aCN = DataHelper.TryGetValueFromReader(reader,  "ACN", CType(Nothing, String))
        _storeIPAddress = DataHelper.TryGetValueFromReader(reader,  "StoreIPAddress", CType(Nothing, String))
        ' LiveStatus again falls back to 0, not Integer.MinValue.
        _liveStatus = DataHelper.TryGetValueFromReader(reader,  "LiveStatus", 0)
        _promotionPathID = DataHelper.TryGetValueFromReader(reader,  "PromotionPathID", Long.MinValue)

        ' Close is reached only after every field has been read. If any read throws, the reader is
        ' still open and the caller must close it.
        If closeAfterRead Then 
            ' Closing here ends the reader for the caller too. A caller looping with While
            ' reader.Read() must use the False overload, or the next Read fails on a closed
            ' reader.
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Loads from a key/value map. Strings fall back to String.Empty, not Nothing. Every other
    ''' fallback matches the row and reader loaders.
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        ' IDictionary is the non-generic interface, so values come out as Object. Each key here is
        ' spelled exactly as the matching column in the other loaders.
        _entityID = DataHelper.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
        ' String.Empty here versus Nothing in the other loaders: a missing Entity name compares
        ' unequal across sources.
        _entity = DataHelper.TryGetValueFromDictionary(dictionary, "Entity", String.Empty)
        _entityTypeID = DataHelper.TryGetValueFromDictionary(dictionary, "EntityTypeID", Long.MinValue)
        _ownerEntityID = DataHelper.TryGetValueFromDictionary(dictionary, "OwnerEntityID", Long.MinValue)
        _address1 = DataHelper.TryGetValueFromDictionary(dictionary, "Address1", String.Empty)
        _address2 = DataHelper.TryGetValueFromDictionary(dictionary, "Address2", String.Empty)
        _city = DataHelper.TryGetValueFromDictionary(dictionary, "City", String.Empty)
        _state = DataHelper.TryGetValueFromDictionary(dictionary, "State", String.Empty)
        _postCode = DataHelper.TryGetValueFromDictionary(dictionary, "PostCode", String.Empty)
        _country = DataHelper.TryGetValueFromDictionary(dictionary, "Country", String.Empty)
        _telephone = DataHelper.TryGetValueFromDictionary(dictionary, "Telephone", String.Empty)
        _fax = DataHelper.TryGetValueFromDictionary(dictionary, "Fax", String.Empty)
        _mailAddress1 = DataHelper.TryGetValueFromDictionary(dictionary, "MailAddress1", String.Empty)
        _mailAddress2 = DataHelper.TryGetValueFromDictionary(dictionary, "MailAddress2", String.Empty)
        _mailCity = DataHelper.TryGetValueFromDictionary(dictionary, "MailCity", String.Empty)
        _mailState = DataHelper.TryGetValueFromDictionary(dictionary, "MailState", String.Empty)
        _mailPostCode = DataHelper.TryGetValueFromDictionary(dictionary, "MailPostCode", String.Empty)
        _mailCountry = DataHelper.TryGetValueFromDictionary(dictionary, "MailCountry", String.Empty)
        _reportsTo = DataHelper.TryGetValueFromDictionary(dictionary, "ReportsTo", Long.MinValue)
        _style = DataHelper.TryGetValueFromDictionary(dictionary, "Style", String.Empty)
        _class = DataHelper.TryGetValueFromDictionary(dictionary, "Class", String.Empty)
        _status = DataHelper.TryGetValueFromDictionary(dictionary, "Status", String.Empty)
        _territory = DataHelper.TryGetValueFromDictionary(dictionary, "Territory", String.Empty)
        _ownership = DataHelper.TryGetValueFromDictionary(dictionary, "Ownership", String.Empty)
        _areaManager = DataHelper.TryGetValueFromDictionary(dictionary, "AreaManager", String.Empty)
        _currentPeriod = DataHelper.TryGetValueFromDictionary(dictionary, "CurrentPeriod", Long.MinValue)
        _currency = DataHelper.TryGetValueFromDictionary(dictionary, "Currency", Long.MinValue)
        ' The numeric fallbacks match the row and reader loaders. Only the string fallbacks
        ' differ.
        _taxCode = DataHelper.TryGetValueFromDictionary(dictionary, "TaxCode", Short.MinValue)
        _applyTax_Product = DataHelper.TryGetValueFromDictionary(dictionary, "ApplyTax_Product", Integer.MinValue)
        _fiscalYear = DataHelper.TryGetValueFromDictionary(dictionary, "FiscalYear", Long.MinValue)
        _aBN = DataHelper.TryGetValueFromDictionary(dictionary, "ABN", String.Empty)
        _legalOwner = DataHelper.TryGetValueFromDictionary(dictionary, "LegalOwner", String.Empty)
        _firstName = DataHelper.TryGetValueFromDictionary(dictionary, "FirstName", String.Empty)
        _lastName = DataHelper.TryGetValueFromDictionary(dictionary, "LastName", String.Empty)
        _contact_Phone = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Phone", String.Empty)
        _contact_Fax = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Fax", String.Empty)
        _contact_Email = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Email", String.Empty)
        _contact_Mobile = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Mobile", String.Empty)
        _firstName1 = DataHelper.TryGetValueFromDictionary(dictionary, "FirstName1", String.Empty)
        _lastName1 = DataHelper.TryGetValueFromDictionary(dictionary, "LastName1", String.Empty)
        _contact_Phone1 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Phone1", String.Empty)
        _contact_Fax1 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Fax1", String.Empty)
        _contact_Email1 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Email1", String.Empty)
        _contact_Mobile1 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Mobile1", String.Empty)
        _firstName2 = DataHelper.TryGetValueFromDictionary(dictionary, "FirstName2", String.Empty)
        _lastName2 = DataHelper.TryGetValueFromDictionary(dictionary, "LastName2", String.Empty)
        _contact_Phone2 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Phone2", String.Empty)
        _contact_Fax2 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Fax2", String.Empty)
        _contact_Email2 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Email2", String.Empty)
        _contact_Mobile2 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Mobile2", String.Empty)
        _firstName3 = DataHelper.TryGetValueFromDictionary(dictionary, "FirstName3", String.Empty)
        _lastName3 = DataHelper.TryGetValueFromDictionary(dictionary, "LastName3", String.Empty)
        _contact_Phone3 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Phone3", String.Empty)
        _contact_Fax3 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Fax3", String.Empty)
        _contact_Email3 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Email3", String.Empty)
        _contact_Mobile3 = DataHelper.TryGetValueFromDictionary(dictionary, "Contact_Mobile3", String.Empty)
        ' Dates fall back to DATETIME_NULL here too, so date tests behave the same for every
        ' source.
        _openDate = DataHelper.TryGetValueFromDictionary(dictionary, "OpenDate", MxConstants.DATETIME_NULL)
        _closeDate = DataHelper.TryGetValueFromDictionary(dictionary, "CloseDate", MxConstants.DATETIME_NULL)
        _distributorID = DataHelper.TryGetValueFromDictionary(dictionary, "DistributorID", Long.MinValue)
        _forecastNewStoreEstimateType = DataHelper.TryGetValueFromDictionary(dictionary, "ForecastNewStoreEstimateType", String.Empty)
        _forecastSimilarStoreID = DataHelper.TryGetValueFromDictionary(dictionary, "ForecastSimilarStoreID", Long.MinValue)
        _forecastNewStorePercent = DataHelper.TryGetValueFromDictionary(dictionary, "ForecastNewStorePercent", Double.MinValue)
        _forecastStoreForecastPercent = DataHelper.TryGetValueFromDictionary(dictionary, "ForecastStoreForecastPercent", Double.MinValue)
        _locationID = DataHelper.TryGetValueFromDictionary(dictionary, "LocationID", Long.MinValue)
        _siteType = DataHelper.TryGetValueFromDictionary(dictionary, "SiteType", String.Empty)
        _returnType = DataHelper.TryGetValueFromDictionary(dictionary, "ReturnType", String.Empty)
        _performForecast = DataHelper.TryGetValueFromDictionary(dictionary, "PerformForecast", Integer.MinValue)
        _royaltyModel = DataHelper.TryGetValueFromDictionary(dictionary, "RoyaltyModel", String.Empty)
        _principalRoyalty = DataHelper.TryGetValueFromDictionary(dictionary, "PrincipalRoyalty", Double.MinValue)
        _payNote = DataHelper.TryGetValueFromDictionary(dictionary, "PayNote", Integer.MinValue)
        _payFeesInstruction = DataHelper.TryGetValueFromDictionary(dictionary, "PayFeesInstruction", String.Empty)
        _payAdFundInstruction = DataHelper.TryGetValueFromDictionary(dictionary, "PayAdFundInstruction", String.Empty)
        _includeInStoreSales = DataHelper.TryGetValueFromDictionary(dictionary, "IncludeInStoreSales", Integer.MinValue)
        _incldeInPurchaseReports = DataHelper.TryGetValueFromDictionary(dictionary, "IncldeInPurchaseReports", Integer.MinValue)
        _includeInBudgetReports = DataHelper.TryGetValueFromDictionary(dictionary, "IncludeInBudgetReports", Integer.MinValue)
        _includeInManageReports = DataHelper.TryGetValueFromDictionary(dictionary, "IncludeInManageReports", Integer.MinValue)
        _useGPManager = DataHelper.TryGetValueFromDictionary(dictionary, "UseGPManager", Integer.MinValue)
        _useSpeedOfService = DataHelper.TryGetValueFromDictionary(dictionary, "UseSpeedOfService", Integer.MinValue)
        _openTime = DataHelper.TryGetValueFromDictionary(dictionary, "OpenTime", String.Empty)
        _closeTime = DataHelper.TryGetValueFromDictionary(dictionary, "CloseTime", String.Empty)
        _openSegment = DataHelper.TryGetValueFromDictionary(dictionary, "OpenSegment", Integer.MinValue)
        _closeSegment = DataHelper.TryGetValueFromDictionary(dictionary, "CloseSegment", Integer.MinValue)
        _storeTitle = DataHelper.TryGetValueFromDictionary(dictionary, "StoreTitle", String.Empty)
        _storeNumber = DataHelper.TryGetValueFromDictionary(dictionary, "StoreNumber", String.Empty)
        _kPICOGS = DataHelper.TryGetValueFromDictionary(dictionary, "KPICOGS", Integer.MinValue)
        _defaultAccountLinkID = DataHelper.TryGetValueFromDictionary(dictionary, "DefaultAccountLinkID", Long.MinValue)
        _gLAssignmentCode = DataHelper.TryGetValueFromDictionary(dictionary, "GLAssignmentCode", String.Empty)
        _gLCostCentreCode = DataHelper.TryGetValueFromDictionary(dictionary, "GLCostCentreCode", String.Empty)
        _accSystemID = DataHelper.TryGetValueFromDictionary(dictionary, "AccSystemID", Long.MinValue)
        ' CByte(0) again, keeping the fallback typed as Byte.
        _purchaseJournal = DataHelper.TryGetValueFromDictionary(dictionary, "PurchaseJournal", CByte(0))
        _payrollCompanyID = DataHelper.TryGetValueFromDictionary(dictionary, "PayrollCompanyID", String.Empty)
        _payrollDivisionID = DataHelper.TryGetValueFromDictionary(dictionary, "PayrollDivisionID", String.Empty)
        _payrollDepartmentID = DataHelper.TryGetValueFromDictionary(dictionary, "PayrollDepartmentID", String.Empty)
        _timeZoneOffsetHours = DataHelper.TryGetValueFromDictionary(dictionary, "TimeZoneOffsetHours", Double.MinValue)
        _languageId = DataHelper.TryGetValueFromDictionary(dictionary, "LanguageId", Integer.MinValue)
        _quatroID = DataHelper.TryGetValueFromDictionary(dictionary, "QuatroID", String.Empty)
        _longDateFormat = DataHelper.TryGetValueFromDictionary(dictionary, "LongDateFormat", String.Empty)
        _shortDateFormat = DataHelper.TryGetValueFromDictionary(dictionary, "ShortDateFormat", String.Empty)
        _currentbalance = DataHelper.TryGetValueFromDictionary(dictionary, "currentbalance", Double.MinValue)
        ' A False fallback, as in the other loaders.
        _isactive = DataHelper.TryGetValueFromDictionary(dictionary, "isactive", False)
        _defaultStoreFloat = DataHelper.TryGetValueFromDictionary(dictionary, "DefaultStoreFloat", Decimal.MinValue)
        _defaultRegisterFloat = DataHelper.TryGetValueFromDictionary(dictionary, "DefaultRegisterFloat", Decimal.MinValue)
        _targetStoreFloat = DataHelper.TryGetValueFromDictionary(dictionary, "TargetStoreFloat", Decimal.MinValue)
        _numberOfRegisterFloats = DataHelper.TryGetValueFromDictionary(dictionary, "NumberOfRegisterFloats", Integer.MinValue)
        _orderRouting = DataHelper.TryGetValueFromDictionary(dictionary, "OrderRouting", String.Empty)
        _cultureID = DataHelper.TryGetValueFromDictionary(dictionary, "CultureID", Long.MinValue)
        _webSiteID = DataHelper.TryGetValueFromDictionary(dictionary, "WebSiteID", Integer.MinValue)
        _storeChangeFund = DataHelper.TryGetValueFromDictionary(dictionary, "StoreChangeFund", Double.MinValue)
        _exportStartDate = DataHelper.TryGetValueFromDictionary(dictionary, "ExportStartDate", MxConstants.DATETIME_NULL)
        _defaultStoreTotalFloat = DataHelper.TryGetValueFromDictionary(dictionary, "DefaultStoreTotalFloat", Double.MinValue)
        ' The same working rate defaults as the other loaders.
        _overTimeThreshold = DataHelper.TryGetValueFromDictionary(dictionary, "OverTimeThreshold", 40.0)
        _overTimeRate = DataHelper.TryGetValueFromDictionary(dictionary, "OverTimeRate", 1.5)
        _holidayRate = DataHelper.TryGetValueFromDictionary(dictionary, "HolidayRate", 2.0)
        _taxRate = DataHelper.TryGetValueFromDictionary(dictionary, "TaxRate", 0.0)
        _dMRRate = DataHelper.TryGetValueFromDictionary(dictionary, "DMRRate", 0.05)
        _skinId = DataHelper.TryGetValueFromDictionary(dictionary, "SkinId", Short.MinValue)
        _vendorID = DataHelper.TryGetValueFromDictionary(dictionary, "VendorID", Long.MinValue)
        _gLN = DataHelper.TryGetValueFromDictionary(dictionary, "GLN", String.Empty)
        _isFeeTaxable = DataHelper.TryGetValueFromDictionary(dictionary, "IsFeeTaxable", False)
        _labourZoneTypeID = DataHelper.TryGetValueFromDictionary(dictionary, "LabourZoneTypeID", Integer.MinValue)
        _description2 = DataHelper.TryGetValueFromDictionary(dictionary, "Description2", String.Empty)
        _grossArea = DataHelper.TryGetValueFromDictionary(dictionary, "GrossArea", Integer.MinValue)
        _sellingArea = DataHelper.TryGetValueFromDictionary(dictionary, "SellingArea", Integer.MinValue)
        _tempCloseDate = DataHelper.TryGetValueFromDictionary(dictionary, "TempCloseDate", MxConstants.DATETIME_NULL)
        _reopenDate = DataHelper.TryGetValueFromDictionary(dictionary, "ReopenDate", MxConstants.DATETIME_NULL)
        _trafficCounterID = DataHelper.TryGetValueFromDictionary(dictionary, "TrafficCounterID", Integer.MinValue)
        _testMarketID = DataHelper.TryGetValueFromDictionary(dictionary, "TestMarketID", Integer.MinValue)
        ' A missing CalendarID is Nothing here too, unlike the strings in this loader.
        _calendarID = DataHelper.TryGetValueFromDictionary(dictionary, "CalendarID", CType(Nothing, Integer?))
        _viewRightsEntityID = DataHelper.TryGetValueFromDictionary(dictionary, "ViewRightsEntityID", Long.MinValue)
        _storeEmail = DataHelper.TryGetValueFromDictionary(dictionary, "StoreEmail", String.Empty)
        _latitude = DataHelper.TryGetValueFromDictionary(dictionary, "Latitude", Decimal.MinValue)
        _longitude = DataHelper.TryGetValueFromDictionary(dictionary, "Longitude", Decimal.MinValue)
        _timeZone = DataHelper.TryGetValueFromDictionary(dictionary, "TimeZone", String.Empty)
        _aCN = DataHelper.TryGetValueFromDictionary(dictionary, "ACN", String.Empty)
        _storeIPAddress = DataHelper.TryGetValueFromDictionary(dictionary, "StoreIPAddress", String.Empty)
        ' LiveStatus again falls back to 0, like the other loaders.
        _liveStatus = DataHelper.TryGetValueFromDictionary(dictionary, "LiveStatus", 0)
        ' The last read. The dictionary is only read, and nothing is reported.
        _promotionPathID = DataHelper.TryGetValueFromDictionary(dictionary, "PromotionPathID", Long.MinValue)
    End Sub
#End Region


#Region " IDomainObject Members "

    ''' <summary>
    ''' Lazily built snapshot of all values, keyed by property name. Every setter sets it back to
    ''' Nothing. As a plain instance field of a Serializable class, a built dictionary is included
    ''' in binary serialization.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' XmlSerializer cannot serialize dictionary types, and every value in it is already exposed
    ''' through its own property.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Built on the first read after construction or after any setter. The constructors
            ' write fields directly and never fill it, so they never need to clear it.
            If _items Is Nothing Then
                ' A new dictionary each time the cache is rebuilt. An instance handed out earlier
                ' is not updated.
                _items = New Dictionary(Of String, Object)

                ' Values are boxed copies taken at build time. Add throws ArgumentException on a
                ' duplicate key, so a new column needs a key not already used. Keys match property
                ' names exactly, and lookups are case-sensitive.
                _items.Add("EntityID", _entityID)
                ' A Nothing string is added as a Nothing value. ContainsKey("Entity") is therefore
                ' True even when the name is missing, and the value read back is Nothing.
                _items.Add("Entity", _entity)
                _items.Add("EntityTypeID", _entityTypeID)
                _items.Add("OwnerEntityID", _ownerEntityID)
                _items.Add("Address1", _address1)
                _items.Add("Address2", _address2)
                _items.Add("City", _city)
                _items.Add("State", _state)
                _items.Add("PostCode", _postCode)
                _items.Add("Country", _country)
                _items.Add("Telephone", _telephone)
                _items.Add("Fax", _fax)
                _items.Add("MailAddress1", _mailAddress1)
                _items.Add("MailAddress2", _mailAddress2)
                _items.Add("MailCity", _mailCity)
                _items.Add("MailState", _mailState)
                _items.Add("MailPostCode", _mailPostCode)
                _items.Add("MailCountry", _mailCountry)
                _items.Add("ReportsTo", _reportsTo)
                _items.Add("Style", _style)
                ' Key "Class", with no brackets, matching the PropertyInformation lookup.
                _items.Add("Class", _class)
                _items.Add("Status", _status)
                _items.Add("Territory", _territory)
                _items.Add("Ownership", _ownership)
                _items.Add("AreaManager", _areaManager)
                _items.Add("CurrentPeriod", _currentPeriod)
                _items.Add("Currency", _currency)
                ' Boxed as a Short. CInt(Items("TaxCode")) converts it, but
                ' DirectCast(Items("TaxCode"), Integer) throws InvalidCastException, because
                ' unboxing needs the exact type.
                _items.Add("TaxCode", _taxCode)
                _items.Add("ApplyTax_Product", _applyTax_Product)
                _items.Add("FiscalYear", _fiscalYear)
                _items.Add("ABN", _aBN)
                _items.Add("LegalOwner", _legalOwner)
                _items.Add("FirstName", _firstName)
                _items.Add("LastName", _lastName)
                _items.Add("Contact_Phone", _contact_Phone)
                _items.Add("Contact_Fax", _contact_Fax)
                _items.Add("Contact_Email", _contact_Email)
                _items.Add("Contact_Mobile", _contact_Mobile)
                _items.Add("FirstName1", _firstName1)
                _items.Add("LastName1", _lastName1)
                _items.Add("Contact_Phone1", _contact_Phone1)
                _items.Add("Contact_Fax1", _contact_Fax1)
                _items.Add("Contact_Email1", _contact_Email1)
                _items.Add("Contact_Mobile1", _contact_Mobile1)
                _items.Add("FirstName2", _firstName2)
                _items.Add("LastName2", _lastName2)
                _items.Add("Contact_Phone2", _contact_Phone2)
                _items.Add("Contact_Fax2", _contact_Fax2)
                _items.Add("Contact_Email2", _contact_Email2)
                _items.Add("Contact_Mobile2", _contact_Mobile2)
                _items.Add("FirstName3", _firstName3)
                _items.Add("LastName3", _lastName3)
                _items.Add("Contact_Phone3", _contact_Phone3)
                _items.Add("Contact_Fax3", _contact_Fax3)
                _items.Add("Contact_Email3", _contact_Email3)
                _items.Add("Contact_Mobile3", _contact_Mobile3)
                ' A boxed DateTime. A missing date appears as MxConstants.DATETIME_NULL, not as
                ' Nothing.
                _items.Add("OpenDate", _openDate)
                _items.Add("CloseDate", _closeDate)
                _items.Add("DistributorID", _distributorID)
                _items.Add("ForecastNewStoreEstimateType", _forecastNewStoreEstimateType)
                _items.Add("ForecastSimilarStoreID", _forecastSimilarStoreID)
                ' A boxed Double, including Double.MinValue for a missing percent.
                _items.Add("ForecastNewStorePercent", _forecastNewStorePercent)
                _items.Add("ForecastStoreForecastPercent", _forecastStoreForecastPercent)
                _items.Add("LocationID", _locationID)
                _items.Add("SiteType", _siteType)
                _items.Add("ReturnType", _returnType)
                _items.Add("PerformForecast", _performForecast)
                _items.Add("RoyaltyModel", _royaltyModel)
                _items.Add("PrincipalRoyalty", _principalRoyalty)
                _items.Add("PayNote", _payNote)
                _items.Add("PayFeesInstruction", _payFeesInstruction)
                _items.Add("PayAdFundInstruction", _payAdFundInstruction)
                _items.Add("IncludeInStoreSales", _includeInStoreSales)
                ' The same spelling as the property and the column.
                _items.Add("IncldeInPurchaseReports", _incldeInPurchaseReports)
                _items.Add("IncludeInBudgetReports", _includeInBudgetReports)
                _items.Add("IncludeInManageReports", _includeInManageReports)
                _items.Add("UseGPManager", _useGPManager)
                _items.Add("UseSpeedOfService", _useSpeedOfService)
                _items.Add("OpenTime", _openTime)
                _items.Add("CloseTime", _closeTime)
                _items.Add("OpenSegment", _openSegment)
                _items.Add("CloseSegment", _closeSegment)
                _items.Add("StoreTitle", _storeTitle)
                _items.Add("StoreNumber", _storeNumber)
                _items.Add("KPICOGS", _kPICOGS)
                _items.Add("DefaultAccountLinkID", _defaultAccountLinkID)
                _items.Add("GLAssignmentCode", _gLAssignmentCode)
                _items.Add("GLCostCentreCode", _gLCostCentreCode)
                _items.Add("AccSystemID", _accSystemID)
                ' Boxed as a Byte. DirectCast to Integer fails here in the same way as for
                ' TaxCode.
                _items.Add("PurchaseJournal", _purchaseJournal)
                _items.Add("PayrollCompanyID", _payrollCompanyID)
                _items.Add("PayrollDivisionID", _payrollDivisionID)
                _items.Add("PayrollDepartmentID", _payrollDepartmentID)
                _items.Add("TimeZoneOffsetHours", _timeZoneOffsetHours)
                _items.Add("LanguageId", _languageId)
                _items.Add("QuatroID", _quatroID)
                _items.Add("LongDateFormat", _longDateFormat)
                _items.Add("ShortDateFormat", _shortDateFormat)
                ' Lower-case keys, matching the property names. Items("IsActive") would throw
                ' KeyNotFoundException.
                _items.Add("currentbalance", _currentbalance)
                _items.Add("isactive", _isactive)
                ' A boxed Decimal keeps its scale, so formatting Items("DefaultStoreFloat") shows
                ' the scale that was stored.
                _items.Add("DefaultStoreFloat", _defaultStoreFloat)
                _items.Add("DefaultRegisterFloat", _defaultRegisterFloat)
                _items.Add("TargetStoreFloat", _targetStoreFloat)
                _items.Add("NumberOfRegisterFloats", _numberOfRegisterFloats)
                _items.Add("OrderRouting", _orderRouting)
                _items.Add("CultureID", _cultureID)
                _items.Add("WebSiteID", _webSiteID)
                _items.Add("StoreChangeFund", _storeChangeFund)
                _items.Add("ExportStartDate", _exportStartDate)
                _items.Add("DefaultStoreTotalFloat", _defaultStoreTotalFloat)
                ' The rates appear with their working defaults, so Items cannot show whether they
                ' were loaded or defaulted.
                _items.Add("OverTimeThreshold", _overTimeThreshold)
                _items.Add("OverTimeRate", _overTimeRate)
                _items.Add("HolidayRate", _holidayRate)
                _items.Add("TaxRate", _taxRate)
                _items.Add("DMRRate", _dMRRate)
                ' Boxed as a Short, like TaxCode.
                _items.Add("SkinId", _skinId)
                _items.Add("VendorID", _vendorID)
                _items.Add("GLN", _gLN)
                ' A boxed Boolean. False covers both missing and stored False.
                _items.Add("IsFeeTaxable", _isFeeTaxable)
                _items.Add("LabourZoneTypeID", _labourZoneTypeID)
                _items.Add("Description2", _description2)
                _items.Add("GrossArea", _grossArea)
                _items.Add("SellingArea", _sellingArea)
                _items.Add("TempCloseDate", _tempCloseDate)
                _items.Add("ReopenDate", _reopenDate)
                _items.Add("TrafficCounterID", _trafficCounterID)
                _items.Add("TestMarketID", _testMarketID)
                ' Boxing an Integer? that has no value gives Nothing. Items("CalendarID") is
                ' therefore Nothing for a missing calendar and a boxed Integer otherwise.
                _items.Add("CalendarID", _calendarID)
                _items.Add("ViewRightsEntityID", _viewRightsEntityID)
                _items.Add("StoreEmail", _storeEmail)
                ' A boxed Decimal. Decimal.MinValue marks a missing coordinate.
                _items.Add("Latitude", _latitude)
                _items.Add("Longitude", _longitude)
                _items.Add("TimeZone", _timeZone)
                _items.Add("ACN", _aCN)
                _items.Add("StoreIPAddress", _storeIPAddress)
                ' A boxed Integer that is 0 when missing.
                _items.Add("LiveStatus", _liveStatus)
                ' The last key. The dictionary is complete before it is stored in _items and
                ' returned.
                _items.Add("PromotionPathID", _promotionPathID)
            End If
            ' Returns the cached dictionary itself. A caller that edits it changes what later
            ' readers see until the next setter drops it, and such edits never reach the fields.
            Return _items
        End Get
    End Property

#End Region


#Region " Shared Methods "
    
    ''' <summary>
    ''' Shared "empty" record. EntityID and the other numbers hold their MinValue sentinels, strings
    ''' hold String.Empty, dates hold MxConstants.DATETIME_NULL, and the rates hold their working
    ''' defaults. It is built on first access.
    ''' </summary>
    public Shared ReadOnly Property Empty As Entity
        Get
            ' Created once. Later calls skip this block and return the same object.
            If _empty Is Nothing Then
                ' The fresh object starts with New()'s values, so the rate fields already hold 40,
                ' 1.5, 2, 0 and 0.05 before the With block runs.
                _empty = new Entity()
                ' Values go through the setters, so each value that differs from the fresh
                ' object's field is reported and clears the cache. The rate values, False flags, 0
                ' values and CalendarID already match and report nothing.
                with _empty

                    ' Long.MinValue as EntityID marks the empty record. A row loaded without an
                    ' EntityID column also falls back to Long.MinValue, so compare by reference
                    ' with Empty when that distinction matters.
                    .EntityID = long.MinValue 
                    ' Strings are String.Empty here, unlike the Nothing the row and reader loaders
                    ' fall back to. A loaded record with missing strings does not compare equal,
                    ' field by field, to Empty.
                    .Entity = string.Empty 
                    ' Long.MinValue differs from the fresh 0, so this setter reports a change.
                    .EntityTypeID = long.MinValue 
                    .OwnerEntityID = long.MinValue 
                    .Address1 = string.Empty 
                    .Address2 = string.Empty 
                    .City = string.Empty 
                    .State = string.Empty 
                    .PostCode = string.Empty 
                    .Country = string.Empty 
                    .Telephone = string.Empty 
                    .Fax = string.Empty 
                    .MailAddress1 = string.Empty 
                    .MailAddress2 = string.Empty 
                    .MailCity = string.Empty 
                    .MailState = string.Empty 
                    .MailPostCode = string.Empty 
                    .MailCountry = string.Empty 
                    .ReportsTo = long.MinValue 
                    .Style = string.Empty 
                    .Class = string.Empty 
                    .Status = string.Empty 
                    .Territory = string.Empty 
                    .Ownership = string.Empty 
                    .AreaManager = string.Empty 
                    .CurrentPeriod = long.MinValue 
                    .Currency = long.MinValue 
                    ' Short.MinValue, matching the loaders' TaxCode fallback.
                    .TaxCode = short.MinValue 
                    .ApplyTax_Product = Integer.MinValue 
                    .FiscalYear = long.MinValue 
                    .ABN = string.Empty 
                    .LegalOwner = string.Empty 
                    .FirstName = string.Empty 
                    .LastName = string.Empty 
                    .Contact_Phone = string.Empty 
                    .Contact_Fax = string.Empty 
                    .Contact_Email = string.Empty 
                    .Contact_Mobile = string.Empty 
                    .FirstName1 = string.Empty 
                    .LastName1 = string.Empty 
                    .Contact_Phone1 = string.Empty 
                    .Contact_Fax1 = string.Empty 
                    .Contact_Email1 = string.Empty 
                    .Contact_Mobile1 = string.Empty 
                    .FirstName2 = string.Empty 
                    .LastName2 = string.Empty 
                    .Contact_Phone2 = string.Empty 
                    .Contact_Fax2 = string.Empty 
                    .Contact_Email2 = string.Empty 
                    .Contact_Mobile2 = string.Empty 
                    .FirstName3 = string.Empty 
                    .LastName3 = string.Empty 
                    .Contact_Phone3 = string.Empty 
                    .Contact_Fax3 = string.Empty 
                    .Contact_Email3 = string.Empty 
                    .Contact_Mobile3 = string.Empty 
                    ' DATETIME_NULL, matching the loaders. It is reported only if it differs from
                    ' DateTime's own default.
                    .OpenDate = MxConstants.DATETIME_NULL 
                    .CloseDate = MxConstants.DATETIME_NULL 
                    .DistributorID = long.MinValue 
                    .ForecastNewStoreEstimateType = string.Empty 
                    .ForecastSimilarStoreID = long.MinValue 
                    ' Double.MinValue, matching the loaders' percent fallback.
                    .ForecastNewStorePercent = double.MinValue 
                    .ForecastStoreForecastPercent = double.MinValue 
                    .LocationID = long.MinValue 
                    .SiteType = string.Empty 
                    .ReturnType = string.Empty 
                    .PerformForecast = Integer.MinValue 
                    .RoyaltyModel = string.Empty 
                    .PrincipalRoyalty = double.MinValue 
                    .PayNote = Integer.MinValue 
                    .PayFeesInstruction = string.Empty 
                    .PayAdFundInstruction = string.Empty 
                    .IncludeInStoreSales = Integer.MinValue 
                    .IncldeInPurchaseReports = Integer.MinValue 
                    .IncludeInBudgetReports = Integer.MinValue 
                    .IncludeInManageReports = Integer.MinValue 
                    .UseGPManager = Integer.MinValue 
                    .UseSpeedOfService = Integer.MinValue 
                    .OpenTime = string.Empty 
                    .CloseTime = string.Empty 
                    .OpenSegment = Integer.MinValue 
                    .CloseSegment = Integer.MinValue 
                    .StoreTitle = string.Empty 
                    .StoreNumber = string.Empty 
                    .KPICOGS = Integer.MinValue 
                    .DefaultAccountLinkID = long.MinValue 
                    .GLAssignmentCode = string.Empty 
                    .GLCostCentreCode = string.Empty 
                    .AccSystemID = long.MinValue 
                    ' Byte.MinValue is 0, the same value the loaders use.
                    .PurchaseJournal = byte.MinValue 
                    .PayrollCompanyID = string.Empty 
                    .PayrollDivisionID = string.Empty 
                    .PayrollDepartmentID = string.Empty 
                    .TimeZoneOffsetHours = double.MinValue 
                    .LanguageId = Integer.MinValue 
                    .QuatroID = string.Empty 
                    .LongDateFormat = string.Empty 
                    .ShortDateFormat = string.Empty 
                    .currentbalance = double.MinValue 
                    ' Already False on a fresh object, so this setter reports nothing.
                    .isactive = false 
                    ' Decimal.MinValue, matching the loaders. Arithmetic on Empty's floats throws
                    ' OverflowException just as it does on a loaded missing value.
                    .DefaultStoreFloat = decimal.MinValue 
                    .DefaultRegisterFloat = decimal.MinValue 
                    .TargetStoreFloat = decimal.MinValue 
                    .NumberOfRegisterFloats = Integer.MinValue 
                    .OrderRouting = string.Empty 
                    .CultureID = long.MinValue 
                    .WebSiteID = Integer.MinValue 
                    .StoreChangeFund = double.MinValue 
                    .ExportStartDate = MxConstants.DATETIME_NULL
                    .DefaultStoreTotalFloat = double.MinValue 
                    ' Integer literals widen to Double, so 40 and 2 are stored as 40.0 and 2.0.
                    .OverTimeThreshold = 40
                    .OverTimeRate = 1.5
                    .HolidayRate = 2
                    ' The Integer 0 widens to 0.0, which equals the initializer, so nothing is
                    ' reported.
                    .TaxRate = 0
                    .DMRRate = 0.05
                    .SkinId = short.MinValue 
                    .VendorID = long.MinValue 
                    .GLN = string.Empty 
                    ' False again, so no change is reported.
                    .IsFeeTaxable = false 
                    .LabourZoneTypeID = Integer.MinValue 
                    .Description2 = string.Empty 
                    .GrossArea = Integer.MinValue 
                    .SellingArea = Integer.MinValue 
                    .TempCloseDate = MxConstants.DATETIME_NULL
                    .ReopenDate = MxConstants.DATETIME_NULL
                    .TrafficCounterID = Integer.MinValue 
                    .TestMarketID = Integer.MinValue 
                    ' Nothing gives an empty Integer?, matching the loaders' fallback.
                    .CalendarID = nothing 
                    .ViewRightsEntityID = long.MinValue 
                    .StoreEmail = string.Empty 
                    ' Decimal.MinValue, matching the loaders' coordinate fallback.
                    .Latitude = decimal.MinValue 
                    .Longitude = decimal.MinValue 
                    .TimeZone = string.Empty 
                    .ACN = string.Empty 
                    .StoreIPAddress = string.Empty 
                    .LiveStatus = 0
                    ' The last assignment. After it Empty is complete, and later reads return it
                    ' without running this block again.
                    .PromotionPathID = long.MinValue 
                End With
            End If
            ' The same object every time, and its properties are writable. A value set on it is
            ' seen by every later user of Empty.
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection on every call, one entry per property, in declaration order. Nothing
    ''' is cached, so a caller in a loop rebuilds it each time.
    ''' </summary>
    Public Shared Function PropertyInformation As PropertyInfoCollection
        ' Starts empty. Each Add below appends, so positions in the collection follow the order of
        ' these calls.
        Dim propertyInfo As PropertyInfoCollection = New PropertyInfoCollection()

        ' The type is fixed to Entity. Properties added only in a derived class are not listed,
        ' even when this is called through such a class.
        Dim domainObjectType As Type = GetType(Entity)

        ' GetProperty matches the name case-sensitively among public properties and returns
        ' Nothing when none matches. A renamed property leaves Nothing in the collection unless
        ' these strings change with it.
        propertyInfo.Add(domainObjectType.GetProperty("EntityID"))
        ' Finds the String property named Entity. The class sharing that name does not get in the
        ' way of a lookup among its members.
        propertyInfo.Add(domainObjectType.GetProperty("Entity"))
        propertyInfo.Add(domainObjectType.GetProperty("EntityTypeID"))
        propertyInfo.Add(domainObjectType.GetProperty("OwnerEntityID"))
        propertyInfo.Add(domainObjectType.GetProperty("Address1"))
        propertyInfo.Add(domainObjectType.GetProperty("Address2"))
        propertyInfo.Add(domainObjectType.GetProperty("City"))
        propertyInfo.Add(domainObjectType.GetProperty("State"))
        propertyInfo.Add(domainObjectType.GetProperty("PostCode"))
        propertyInfo.Add(domainObjectType.GetProperty("Country"))
        propertyInfo.Add(domainObjectType.GetProperty("Telephone"))
        propertyInfo.Add(domainObjectType.GetProperty("Fax"))
        propertyInfo.Add(domainObjectType.GetProperty("MailAddress1"))
        propertyInfo.Add(domainObjectType.GetProperty("MailAddress2"))
        propertyInfo.Add(domainObjectType.GetProperty("MailCity"))
        propertyInfo.Add(domainObjectType.GetProperty("MailState"))
        propertyInfo.Add(domainObjectType.GetProperty("MailPostCode"))
        propertyInfo.Add(domainObjectType.GetProperty("MailCountry"))
        propertyInfo.Add(domainObjectType.GetProperty("ReportsTo"))
        propertyInfo.Add(domainObjectType.GetProperty("Style"))
        ' "Class", not "[Class]". The brackets are source syntax only and are not part of the
        ' name.
        propertyInfo.Add(domainObjectType.GetProperty("Class"))
        propertyInfo.Add(domainObjectType.GetProperty("Status"))
        propertyInfo.Add(domainObjectType.GetProperty("Territory"))
        propertyInfo.Add(domainObjectType.GetProperty("Ownership"))
        propertyInfo.Add(domainObjectType.GetProperty("AreaManager"))
        propertyInfo.Add(domainObjectType.GetProperty("CurrentPeriod"))
        propertyInfo.Add(domainObjectType.GetProperty("Currency"))
        ' The PropertyType found here is Short, not Integer.
        propertyInfo.Add(domainObjectType.GetProperty("TaxCode"))
        propertyInfo.Add(domainObjectType.GetProperty("ApplyTax_Product"))
        propertyInfo.Add(domainObjectType.GetProperty("FiscalYear"))
        propertyInfo.Add(domainObjectType.GetProperty("ABN"))
        propertyInfo.Add(domainObjectType.GetProperty("LegalOwner"))
        propertyInfo.Add(domainObjectType.GetProperty("FirstName"))
        propertyInfo.Add(domainObjectType.GetProperty("LastName"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Phone"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Fax"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Email"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Mobile"))
        propertyInfo.Add(domainObjectType.GetProperty("FirstName1"))
        propertyInfo.Add(domainObjectType.GetProperty("LastName1"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Phone1"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Fax1"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Email1"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Mobile1"))
        propertyInfo.Add(domainObjectType.GetProperty("FirstName2"))
        propertyInfo.Add(domainObjectType.GetProperty("LastName2"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Phone2"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Fax2"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Email2"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Mobile2"))
        propertyInfo.Add(domainObjectType.GetProperty("FirstName3"))
        propertyInfo.Add(domainObjectType.GetProperty("LastName3"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Phone3"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Fax3"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Email3"))
        propertyInfo.Add(domainObjectType.GetProperty("Contact_Mobile3"))
        ' The PropertyType found here is DateTime. Nothing in it marks DATETIME_NULL as "missing".
        propertyInfo.Add(domainObjectType.GetProperty("OpenDate"))
        propertyInfo.Add(domainObjectType.GetProperty("CloseDate"))
        propertyInfo.Add(domainObjectType.GetProperty("DistributorID"))
        propertyInfo.Add(domainObjectType.GetProperty("ForecastNewStoreEstimateType"))
        propertyInfo.Add(domainObjectType.GetProperty("ForecastSimilarStoreID"))
        propertyInfo.Add(domainObjectType.GetProperty("ForecastNewStorePercent"))
        propertyInfo.Add(domainObjectType.GetProperty("ForecastStoreForecastPercent"))
        propertyInfo.Add(domainObjectType.GetProperty("LocationID"))
        propertyInfo.Add(domainObjectType.GetProperty("SiteType"))
        propertyInfo.Add(domainObjectType.GetProperty("ReturnType"))
        propertyInfo.Add(domainObjectType.GetProperty("PerformForecast"))
        propertyInfo.Add(domainObjectType.GetProperty("RoyaltyModel"))
        propertyInfo.Add(domainObjectType.GetProperty("PrincipalRoyalty"))
        propertyInfo.Add(domainObjectType.GetProperty("PayNote"))
        propertyInfo.Add(domainObjectType.GetProperty("PayFeesInstruction"))
        propertyInfo.Add(domainObjectType.GetProperty("PayAdFundInstruction"))
        propertyInfo.Add(domainObjectType.GetProperty("IncludeInStoreSales"))
        propertyInfo.Add(domainObjectType.GetProperty("IncldeInPurchaseReports"))
        propertyInfo.Add(domainObjectType.GetProperty("IncludeInBudgetReports"))
        propertyInfo.Add(domainObjectType.GetProperty("IncludeInManageReports"))
        propertyInfo.Add(domainObjectType.GetProperty("UseGPManager"))
        propertyInfo.Add(domainObjectType.GetProperty("UseSpeedOfService"))
        propertyInfo.Add(domainObjectType.GetProperty("OpenTime"))
        propertyInfo.Add(domainObjectType.GetProperty("CloseTime"))
        propertyInfo.Add(domainObjectType.GetProperty("OpenSegment"))
        propertyInfo.Add(domainObjectType.GetProperty("CloseSegment"))
        propertyInfo.Add(domainObjectType.GetProperty("StoreTitle"))
        propertyInfo.Add(domainObjectType.GetProperty("StoreNumber"))
        propertyInfo.Add(domainObjectType.GetProperty("KPICOGS"))
        propertyInfo.Add(domainObjectType.GetProperty("DefaultAccountLinkID"))
        propertyInfo.Add(domainObjectType.GetProperty("GLAssignmentCode"))
        propertyInfo.Add(domainObjectType.GetProperty("GLCostCentreCode"))
        propertyInfo.Add(domainObjectType.GetProperty("AccSystemID"))
        ' The PropertyType found here is Byte.
        propertyInfo.Add(domainObjectType.GetProperty("PurchaseJournal"))
        propertyInfo.Add(domainObjectType.GetProperty("PayrollCompanyID"))
        propertyInfo.Add(domainObjectType.GetProperty("PayrollDivisionID"))
        propertyInfo.Add(domainObjectType.GetProperty("PayrollDepartmentID"))
        propertyInfo.Add(domainObjectType.GetProperty("TimeZoneOffsetHours"))
        propertyInfo.Add(domainObjectType.GetProperty("LanguageId"))
        propertyInfo.Add(domainObjectType.GetProperty("QuatroID"))
        propertyInfo.Add(domainObjectType.GetProperty("LongDateFormat"))
        propertyInfo.Add(domainObjectType.GetProperty("ShortDateFormat"))
        ' Lower-case names, exactly as the properties are declared.
        propertyInfo.Add(domainObjectType.GetProperty("currentbalance"))
        propertyInfo.Add(domainObjectType.GetProperty("isactive"))
        propertyInfo.Add(domainObjectType.GetProperty("DefaultStoreFloat"))
        propertyInfo.Add(domainObjectType.GetProperty("DefaultRegisterFloat"))
        propertyInfo.Add(domainObjectType.GetProperty("TargetStoreFloat"))
        propertyInfo.Add(domainObjectType.GetProperty("NumberOfRegisterFloats"))
        propertyInfo.Add(domainObjectType.GetProperty("OrderRouting"))
        propertyInfo.Add(domainObjectType.GetProperty("CultureID"))
        propertyInfo.Add(domainObjectType.GetProperty("WebSiteID"))
        propertyInfo.Add(domainObjectType.GetProperty("StoreChangeFund"))
        propertyInfo.Add(domainObjectType.GetProperty("ExportStartDate"))
        propertyInfo.Add(domainObjectType.GetProperty("DefaultStoreTotalFloat"))
        propertyInfo.Add(domainObjectType.GetProperty("OverTimeThreshold"))
        propertyInfo.Add(domainObjectType.GetProperty("OverTimeRate"))
        propertyInfo.Add(domainObjectType.GetProperty("HolidayRate"))
        propertyInfo.Add(domainObjectType.GetProperty("TaxRate"))
        propertyInfo.Add(domainObjectType.GetProperty("DMRRate"))
        propertyInfo.Add(domainObjectType.GetProperty("SkinId"))
        propertyInfo.Add(domainObjectType.GetProperty("VendorID"))
        propertyInfo.Add(domainObjectType.GetProperty("GLN"))
        propertyInfo.Add(domainObjectType.GetProperty("IsFeeTaxable"))
        propertyInfo.Add(domainObjectType.GetProperty("LabourZoneTypeID"))
        propertyInfo.Add(domainObjectType.GetProperty("Description2"))
        propertyInfo.Add(domainObjectType.GetProperty("GrossArea"))
        propertyInfo.Add(domainObjectType.GetProperty("SellingArea"))
        propertyInfo.Add(domainObjectType.GetProperty("TempCloseDate"))
        propertyInfo.Add(domainObjectType.GetProperty("ReopenDate"))
        propertyInfo.Add(domainObjectType.GetProperty("TrafficCounterID"))
        propertyInfo.Add(domainObjectType.GetProperty("TestMarketID"))
        ' The PropertyType found here is Nullable(Of Integer). Code that maps property types to
        ' columns must unwrap it, for example with Nullable.GetUnderlyingType.
        propertyInfo.Add(domainObjectType.GetProperty("CalendarID"))
        propertyInfo.Add(domainObjectType.GetProperty("ViewRightsEntityID"))
        propertyInfo.Add(domainObjectType.GetProperty("StoreEmail"))
        propertyInfo.Add(domainObjectType.GetProperty("Latitude"))
        propertyInfo.Add(domainObjectType.GetProperty("Longitude"))
        propertyInfo.Add(domainObjectType.GetProperty("TimeZone"))
        propertyInfo.Add(domainObjectType.GetProperty("ACN"))
        propertyInfo.Add(domainObjectType.GetProperty("StoreIPAddress"))
        propertyInfo.Add(domainObjectType.GetProperty("LiveStatus"))
        ' The last Add. The collection holds one entry for each call above, including Nothing for
        ' any name that was not found.
        propertyInfo.Add(domainObjectType.GetProperty("PromotionPathID"))

        ' The caller gets its own collection. It is not shared with other calls.
        Return propertyInfo
    End Function

#End Region

#Region " IReader Members "

    ''' <summary>
    ''' The same list as PropertyInformation. Reader columns carry the property names, as the column
    ''' strings in the reader constructor show.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation As PropertyInfoCollection
        ' Calls PropertyInformation, so this also returns a fresh collection built by reflection
        ' on every call.
        Return PropertyInformation()
    End Function

#End Region

End Class
