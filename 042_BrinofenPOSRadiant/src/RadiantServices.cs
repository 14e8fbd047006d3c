/*
 * Builds 64-bit transaction IDs for generated records and maps destination IDs to SalesServiceType
 * values. Business-date IDs hold a 3-bit type code at bit 60 and a packed date in the low 32 bits.
 * Shift IDs always set bit 63, set bit 62 when open, and hold the shift ID from bit 32 and the
 * operator ID in the low 32 bits. Because bit 63 is clear in one layout and always set in the
 * other, the two kinds of ID cannot collide.
 */
using System;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Brinofen.POS.Radiant.LiteSum;

namespace Brinofen.POS.Radiant
{
	public class RadiantServices
	{
		public RadiantServices()
		{
		}

		public enum LiteSumTranType
		{
			DayStart = 0,
			DaySummary,
			DayCheck,
			DayEnd,
			ShiftOpen,
			ShiftClose
		}

		
		/// <summary>
		/// Rejects any shift ID with bit 30 or 31 set, negative IDs included. After that check, the
		/// mask leaves the value unchanged.
		/// </summary>
		private static int GetDataAFromShiftId(int shiftId)
		{
			// Keep the top two bits of the shift ID clear
			// because they hold the pattern and open flags
			// of the generated transaction ID.
			if ((shiftId & (3 << 30)) != 0)
			{
				throw new ArgumentOutOfRangeException("shiftId"
					, "LiveLink cannot handle fault tolerant shifts for terminals with IDs greater than 63");
			}

			return shiftId & 0x3FFFFFFF;
		}

		private static int GetDataBFromOperatorId(int operatorId)
		{
			return operatorId;
		}

		/// <summary>
		/// Example: open true, dataA 5 and dataB 7 give 0xC000000500000007. The (uint) cast keeps a
		/// negative dataB to the low 32 bits without sign-extending into the upper bits.
		/// </summary>
		private static long GetPattern1(bool open
			, int dataA, int dataB)
		{
			if (((int)dataA & (3 << 30)) != 0)
			{
				throw new ArgumentOutOfRangeException();
			}

			ulong result = 0x8000000000000000;

			if (open)
			{
				result |= 0x4000000000000000;
			}

			result |= (ulong)dataA << 32;
			result |= (uint)dataB;

			return (long)result;
		}

		/// <summary>
		/// Only the four day types have codes, 1 to 4. Shift types and any other value throw, so
		/// shift records must use GetTransactionIDForShift.
		/// </summary>
		private static int GetCodeFromLiteSumTranType(LiteSumTranType lstt)
		{
			int result; 

			switch (lstt)
			{
				case LiteSumTranType.DayStart:
					result = 1;
					break;
				case LiteSumTranType.DaySummary:
					result = 2;
					break;
				case LiteSumTranType.DayCheck:
					result = 3;
					break;
				case LiteSumTranType.DayEnd:
					result = 4;
					break;
				case LiteSumTranType.ShiftOpen:
					throw new ArgumentException();
				case LiteSumTranType.ShiftClose:
					throw new ArgumentException();
				default:
					throw new ArgumentException();
			}

			return result;
		}

		/// <summary>
		/// Packs the date as Year*1024 + Month*32 + Day. Month (at most 12) and day (at most 31)
		/// each fit in five bits, so the fields never overlap. For example, month 12 and day 31 add
		/// 384 + 31 = 415 to the shifted year.
		/// </summary>
		private static int GetDataBFromDate(DateTime date)
		{
            long resultDate = Convert.ToInt64(date.Year) << 10;
            resultDate += Convert.ToInt64(date.Month) << 5;
			resultDate += Convert.ToInt64(date.Day );
		    return (int)resultDate;
		}

		/// <summary>
		/// Codes must fit in three bits (0 to 7). Shifted by 60 they occupy bits 60 to 62, which
		/// leaves bit 63 clear. Example: DayEnd code 4 gives 0x4000000000000000 OR the packed date.
		/// </summary>
		private static long GetPattern2(int code, int dataB)
		{
			if (((int)code & ~0x7) != 0)
			{
				throw new ArgumentOutOfRangeException();
			}

			return (uint)dataB | ((long)code << 60);
		}

		/// <summary>
		/// The result depends only on the type and the date, so repeated calls for the same day
		/// always yield the same ID, and Submit then bumps the version instead of adding a new ID.
		/// </summary>
		public static long GetTransactionIDForBusinessDate(LiteSumTranType lstt, DateTime businessDate)
		{
			int dataA = GetCodeFromLiteSumTranType(lstt);
			int dataB = GetDataBFromDate(businessDate);

			return GetPattern2(dataA, dataB);
		}

		public static long GetTransactionIDForShift(bool open, int operatorId, int shiftId)
		{
			int dataA = GetDataAFromShiftId(shiftId);
			int dataB = GetDataBFromOperatorId(operatorId);

			return GetPattern1(open, dataA, dataB);
		}

		/// <summary>
		/// Marked obsolete with error set to true, so any call to it fails to compile.
		/// </summary>
		[Obsolete("No longer including time in generated transaction ID. Use one of the GetTransactionIDFor... methods instead.", true)]
		public static long GetTransactionIDFromTime(DateTime time)
		{
			return time.Ticks - new DateTime(2011, 1, 1).Ticks;
		}

		/// <summary>
		/// Several destination IDs map to the same value, for example 1000002, 1000008 and 1000009.
		/// Any ID not listed falls through to the same value as 1000001.
		/// </summary>
		public static SalesServiceType ConvertToSalesServiceType(int destinationId)
		{
			switch (destinationId)
			{
				case 1000001:
					return (SalesServiceType)3;

				case 1000003:
					return (SalesServiceType)0;

				case 1000004:
					return (SalesServiceType)5;

				case 1000002:
				case 1000008:
				case 1000009:
					return (SalesServiceType)4;

				case 1000006:
					return (SalesServiceType)12;

				case 1000010:
					return (SalesServiceType)13;

				case 1000013:
					return (SalesServiceType)2;

				case 1000012:
					return (SalesServiceType)1;

				case 1000017:
					return (SalesServiceType)16;

				case 1000016:
					return (SalesServiceType)15;

				case 1000015:
					return (SalesServiceType)14;

				case 1000018:
					return (SalesServiceType)17;

				case 1000020:
					return (SalesServiceType)18;

				case 1000028:
					return (SalesServiceType)28;

				case 1000029:
					return (SalesServiceType)19;

				case 1000030:
					return (SalesServiceType)20;

				case 1000031:
					return (SalesServiceType)21;

				case 1000032:
					return (SalesServiceType)22;

				case 1000033:
					return (SalesServiceType)23;

				case 1000024:
					return (SalesServiceType)24;

				case 1000025:
					return (SalesServiceType)2;

				case 1000026:
					return (SalesServiceType)26;

				case 1000027:
					return (SalesServiceType)27;

				default:
					return (SalesServiceType)3;

			}

		}
	}
}
