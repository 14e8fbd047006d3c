/*
 * Builds 64-bit transaction IDs by packing fields into fixed bit ranges. Shift IDs set bit 63, put
 * the open flag in bit 62, the masked shift id in bits 61 to 32, and the operator id in the low 32
 * bits. Business-date IDs leave bit 63 clear, put a 3-bit type code in bits 62 to 60, and a packed
 * date in the low 32 bits. Because of bit 63, the two kinds cannot collide.
 */
using System;

namespace Brinofen.POS.RPOS
{
    public class RadiantServices
    {
#region utils

        /// <summary>
        /// shiftId is widened to long with sign extension before the mask. Any negative id
        /// therefore also has bit 31 set and throws; otherwise only the low 30 bits are returned.
        /// </summary>
        private static int GetDataAFromShiftId(int shiftId)
        {
            if ((shiftId & 0xC0000000L) != 0L)
            {
                // FTT shift ids have a fault holder operator in the uint bits 31..30
                throw new ArgumentOutOfRangeException(
                    "shiftId",
                    "LiveLink cannot handle fault tolerant shifts for terminals with IDs greater than 63");
            }
            return shiftId & 0x3FFFFFFF;
        }

        private static int GetDataBFromOperatorId(int operatorId)
        {
            return operatorId;
        }

        /// <summary>
        /// Casting dataB to uint before OR-ing stops a negative operator id from sign-extending
        /// into the upper fields. Example: open, dataA 5 and dataB 7 give 0xC000000500000007, which
        /// is negative as a long.
        /// </summary>
        private static long GetPattern1(bool open,int dataA, int dataB)
        {
            if ((dataA & 0xC0000000) != 0)
            {
                throw new ArgumentOutOfRangeException();
            }

            ulong data = 0x8000000000000000;
            if (open)
            {
                data |= 1UL << 62;
            }
            data |= (ulong) dataA << 32;
            data |= (uint) dataB;

            return (long) data;
        }

        /// <summary>
        /// Only the four day-level types have codes here, numbered 1 to 4. ShiftOpen and ShiftClose
        /// throw; shift IDs are built by GetTransactionIDForShift.
        /// </summary>
        private static int GetCodeFromLiteSumTranType(LiteSumTranType lstt)
        {
            switch (lstt)
            {
                case LiteSumTranType.DayStart:
                    //0001
                    return 1;
                case LiteSumTranType.DaySummary:
                    //0010
                    return 2;
                case LiteSumTranType.DayCheck:
                    //0011
                    return 3;
                case LiteSumTranType.DayEnd:
                    //0100
                    return 4;
                default:
                    throw new ArgumentException();
            }
        }

        /// <summary>
        /// Packs the date as the year from bit 10 upward, the month in bits 9 to 5 and the day in
        /// bits 4 to 0. Example: month 3 and day 15 contribute 3*32 + 15 = 111, which is added to
        /// year*1024.
        /// </summary>
        private static int GetDataBFromDate(DateTime date)
        {
            return (date.Year << 10) | (date.Month << 5) | date.Day;
        }

        /// <summary>
        /// The code must fit in 3 bits (0 to 7) and lands in bits 62 to 60, so bit 63 stays clear
        /// and these IDs stay positive. Example: DayEnd has code 4, giving 0x4000000000000000 plus
        /// the packed date.
        /// </summary>
        private static long GetPattern2(int code, int dataB)
        {
            if ((code & ~ 7) != 0)
            {
                throw new ArgumentOutOfRangeException();
            }
            return ((long)code << 60) | (uint)dataB;
        }

        public enum LiteSumTranType
        {
            DayStart, DaySummary, DayCheck, DayEnd, ShiftOpen, ShiftClose
        }

#endregion  utils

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
        /// Marked obsolete with the error flag set, so any call to it fails to compile.
        /// </summary>
        [Obsolete("No longer including time in generated transaction ID. Use one of the GetTransactionIDFor... methods instead.",true)]
        public static long GetTransactionIDFromTime(DateTime time)
        {
            return time.Ticks - new DateTime(2011, 1, 1).Ticks;
        }
    }
}
