/*
 * Validates a property by converting the value, the minimum and the maximum to the chosen numeric
 * type and checking the inclusive range between them. The constructor without a message leaves the
 * error text to the base attribute's default.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace Brinofen.Common.ValidationAttributes
{
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = true, Inherited = false)]
    public class CustomRangeAttribute : ValidationAttribute
    {
        public enum RangeType
        {
            Int,
            Long,
            Decimal
        }

        private RangeType _rangeType;
        private object _minValue;
        private object _maxValue;

        public CustomRangeAttribute(RangeType rangeType, object minValue, object maxValue, string errorMessage) : base(errorMessage)
        {
            this._rangeType = rangeType;
            this._minValue = minValue;
            this._maxValue = maxValue;
        }

        public CustomRangeAttribute(RangeType rangeType, object minValue, object maxValue)
        {
            this._rangeType = rangeType;
            this._minValue = minValue;
            this._maxValue = maxValue;
        }

        public override bool IsValid(object value)
        {
            switch (_rangeType)
            {
                case RangeType.Decimal:
                    // Convert.ToDecimal turns null into 0, so a null value is checked as zero.
                    var decimalValue = Convert.ToDecimal(value);
                    if (decimalValue >= Convert.ToDecimal(_minValue) && decimalValue <= Convert.ToDecimal(_maxValue)) return true;
                    break;
                case RangeType.Int:
                    // Convert.ToInt32 rounds fractions. Example: with a range of 1 to 10, 10.4
                    // becomes 10 and passes, while 10.6 becomes 11 and fails. A non-numeric string
                    // throws FormatException instead of returning false.
                    var intValue = Convert.ToInt32(value);
                    if (intValue >= Convert.ToInt32(_minValue) && intValue <= Convert.ToInt32(_maxValue)) return true;
                    break;
                case RangeType.Long:
                    var longValue = Convert.ToInt64(value);
                    if (longValue >= Convert.ToInt64(_minValue) && longValue <= Convert.ToInt64(_maxValue)) return true;
                    break;
            }

            // Reached when the value is out of range or the range type matches no case.
            return false;
        }
    }
}
