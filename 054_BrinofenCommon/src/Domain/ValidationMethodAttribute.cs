/*
 * Tags a non-public, parameterless instance method for ValidationHelper.ValidateMethods to call
 * during validation.
 */
using System;

namespace Brinofen.Common.Domain
{
    [AttributeUsage(AttributeTargets.Method)]
    public class ValidationMethodAttribute : Attribute
    {
        #region Constructors

        public ValidationMethodAttribute()
        {
        }

        #endregion
    }
}
