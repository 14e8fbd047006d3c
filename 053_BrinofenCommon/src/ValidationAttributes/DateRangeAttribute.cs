/*
 * Checks that a property's date falls within two bounds, which are parsed from strings when the
 * attribute is built. A null or empty value counts as valid.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace Brinofen.Common.ValidationAttributes
{
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = true, Inherited = false)]
    public class DateRangeAttribute: ValidationAttribute
    {
        private DateTime _minDate;
        private DateTime _maxDate;

        public DateRangeAttribute(string minDate, string maxDate)
        {
            // Bounds parse with the current culture, and an unparsable bound throws when the
            // attribute is created.
            this._minDate = DateTime.Parse(minDate);
            this._maxDate = DateTime.Parse(maxDate);
        }

        public override bool IsValid(object value)
        {
            if (value == null || string.Empty.Equals(value))
            {
                return true;
            }
            DateTime valueToCheck = Convert.ToDateTime(value);
            // Both bounds are inclusive.
            if (valueToCheck < _minDate || valueToCheck > _maxDate)
            {
                return false;
            }
            return true;
        }
    }
}
