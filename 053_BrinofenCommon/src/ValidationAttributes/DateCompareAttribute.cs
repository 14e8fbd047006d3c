/*
 * A class-level validation attribute. It reads two named properties of the validated object,
 * converts both to DateTime, and checks that the first relates to the second as the chosen Is
 * value requires. On failure it sets ErrorMessage to the supplied message, or to one built from
 * the property names, and returns false. AllowMultiple lets a class carry several comparisons.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Linq;

namespace Brinofen.Common.ValidationAttributes {
  [AttributeUsage(AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
  public class DateCompareAttribute : ValidationAttribute {

    private string _propertyName;
    private string _propertyNameToCompare;
    private Is _comparer;
    /// <summary>
    /// Null means IsValid builds its own message from the property names.
    /// </summary>
    private string _errorMessage = null;

    public enum Is {
      GreaterThan = 0, // Later Than
      GreaterThanOrEqualTo = 1, // On or After
      LessThan = 2, // Earlier Than
      LessThanOrEqualTo = 3, // On or Before
      EqualTo = 4,
    }

    #region Constructors

    public DateCompareAttribute(string propertyName, Is comparer, string propertyNameToCompare, string errorMessage) {
      this._propertyName = propertyName;
      this._propertyNameToCompare = propertyNameToCompare;
      this._comparer = comparer;
      this._errorMessage = errorMessage;
    }

    public DateCompareAttribute(string propertyName, Is comparer, string propertyNameToCompare) {
      this._propertyName = propertyName;
      this._propertyNameToCompare = propertyNameToCompare;
      this._comparer = comparer;
    }

    #endregion Constructors

    /// <summary>
    /// Finds each property by exact name through reflection; Single throws if a name matches no
    /// public property. Convert.ToDateTime turns a null value into DateTime.MinValue, so an unset
    /// date compares as the earliest possible.
    /// </summary>
    public override bool IsValid(object value) {
      var properties = value.GetType().GetProperties()
          .Where((x => x.Name == _propertyName || x.Name == _propertyNameToCompare)).ToArray();

      var firstDate = Convert.ToDateTime(properties.Where(x => x.Name == _propertyName).Single().GetValue(value, null));
      var secondDate = Convert.ToDateTime(properties.Where(x => x.Name == _propertyNameToCompare).Single().GetValue(value, null));

      // Each case fails on the opposite of its relation. For example, LessThan fails when
      // firstDate >= secondDate, so equal dates fail LessThan and GreaterThan but pass both
      // OrEqualTo cases.
      switch (_comparer) {
        case Is.LessThan:
          if (firstDate >= secondDate) {
            this.ErrorMessage = _errorMessage ?? string.Format("{0} is not less than {1}", _propertyName, _propertyNameToCompare);
            return false;
          }
          break;
        case Is.LessThanOrEqualTo:
          if (firstDate > secondDate) {
            this.ErrorMessage = _errorMessage ?? string.Format("{0} is not less than or equal to {1}", _propertyName, _propertyNameToCompare);
            return false;
          }
          break;
        case Is.GreaterThan:
          if (firstDate <= secondDate) {
            this.ErrorMessage = _errorMessage ?? string.Format("{0} is not greater than {1}", _propertyName, _propertyNameToCompare);
            return false;
          }
          break;
        case Is.GreaterThanOrEqualTo:
          if (firstDate < secondDate) {
            this.ErrorMessage = _errorMessage ?? string.Format("{0} is not greater than or equal to {1}", _propertyName, _propertyNameToCompare);
            return false;
          }
          break;
        case Is.EqualTo:
          if (firstDate != secondDate) {
            this.ErrorMessage = _errorMessage ?? string.Format("{0} is not equal to {1}", _propertyName, _propertyNameToCompare);
            return false;
          }
          break;
      }
      return true;
    }
  }
}
