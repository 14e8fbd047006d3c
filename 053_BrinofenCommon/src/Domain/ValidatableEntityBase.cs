/*
 * Validates entities. The check methods clear the entity's result list, then
 * ValidationHelper.ValidateAll appends results in a fixed order: first from marked non-public
 * methods, then from data-annotation attributes on properties, then from those on the class. The
 * outcome is read back from that list of ValidationResult objects. The list lives on the entity,
 * so it holds only the latest check's results.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.Common.Enums;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using Brinofen.Common.Exceptions;

namespace Brinofen.Common.Domain
{
    [Serializable]
    public abstract class ValidatableEntityBase : EntityBase, IValidatable
    {
        /// <summary>
        /// Marked NonSerialized, so this field is null after binary deserialization; the
        /// ValidationResults getter recreates an empty list when it is next read.
        /// </summary>
        [NonSerialized] private List<ValidationResult> _validationResult;

        /// <summary>
        /// Only Error results make the entity invalid; warnings do not.
        /// </summary>
        public virtual bool IsValid()
        {
            ValidationResults.Clear();
            return ValidationHelper.ValidateAll(this);
        }

        /// <summary>
        /// Each call reruns the whole validation, so HasError and HasWarning each replace whatever
        /// an earlier check left in the list.
        /// </summary>
        public virtual bool HasError()
        {
            ValidationResults.Clear();
            ValidationHelper.ValidateAll(this);
            return ValidationResults.Any(x => x.Type == ValidationResult.ResultType.Error);
        }

        public virtual bool HasWarning()
        {
            ValidationResults.Clear();
            ValidationHelper.ValidateAll(this);
            return ValidationResults.Any(x => x.Type == ValidationResult.ResultType.Warning);
        }

        [XmlIgnore]
        public virtual List<ValidationResult> ValidationResults
        {
            get { return _validationResult ?? (_validationResult = new List<ValidationResult>()); }
            private set { _validationResult = value; }
        }

        protected ValidatableEntityBase(){}
    }

    public class ValidationHelper
    {
        /// <summary>
        /// The list is not cleared here, so two calls without clearing in between add every result
        /// twice.
        /// </summary>
        public static bool ValidateAll(IValidatable subject) 
        {
            ValidateMethods(subject);
            ValidatePropertyAttributes(subject);
            ValidateClassAttributes(subject);

            // True when no Error result is present; Warning and TimeAndAttendanceException results
            // do not count against it.
            return subject.ValidationResults.Count(x => x.Type == ValidationResult.ResultType.Error) == 0;
        }

        public static void ValidateClassAttributes(IValidatable subject)
        {
            if (subject == null) return;

            // GetCustomAttributes(true) also returns attributes inherited from base classes. Each
            // failing attribute adds one Error, with its message formatted using an empty field
            // name.
            List<ValidationResult> validationResults =
                (from attribute in subject.GetType().GetCustomAttributes(true).OfType<ValidationAttribute>()
                where !attribute.IsValid(subject)
                select new ValidationResult { Type = ValidationResult.ResultType.Error, Message=attribute.FormatErrorMessage(string.Empty)})
                .ToList();
            subject.ValidationResults.AddRange(validationResults);
        }

        public static void ValidatePropertyAttributes(IValidatable subject)
        {
            // Each ValidationAttribute on each property is checked against that property's current
            // value, read through TypeDescriptor.
            var validationResults =
                (from propertyDescriptor in TypeDescriptor.GetProperties(subject).Cast<PropertyDescriptor>()
                 from attribute in propertyDescriptor.Attributes.OfType<ValidationAttribute>()
                 select new { propertyDescriptor, attribute })
                .Where(a => !a.attribute.IsValid(a.propertyDescriptor.GetValue(subject)))
                .Select(a => new ValidationResult { Type = ValidationResult.ResultType.Error, Message = a.attribute.FormatErrorMessage(string.Empty) })
                .ToList();
            subject.ValidationResults.AddRange(validationResults);
        }


        public static void ValidateMethods(IValidatable subject)
        {
            // Only non-public instance methods carrying exactly one ValidationMethodAttribute are
            // run. They are called with no arguments and any return value is discarded, so each
            // method must record its own results.
            IEnumerable<MethodInfo> methodInfos = subject.GetType().GetMethods(BindingFlags.NonPublic | BindingFlags.Instance)
                .Where(x => x.GetCustomAttributes(typeof(ValidationMethodAttribute), false).Count() == 1);

            foreach (MethodInfo methodInfo in methodInfos)
            {
                try
                {
                    methodInfo.Invoke(subject, null);
                }
                catch (Exception ex)
                {
                    // Invoke wraps the method's exception, so the inner one goes to the Service
                    // policy. The policy's answer is ignored, and the remaining methods still run
                    // unless the policy throws.
                    if (ExceptionPolicy.HandleException(ex.InnerException, MxExceptionPolicy.Service)) { }
                }
            }
        }
    }

    [AttributeUsage(AttributeTargets.Method)]
    public class ValidationMethodAttribute : Attribute
    {}

    public class ValidationResult : EntityBase
    {
        public enum ResultType
        {
            Warning = 10,
            Error = 20,
            TimeAndAttendanceException = 30
        }

        public ResultType Type { get; set; }
        public string Message { get; set; }
        public string CodeText { get; set; }
        public int Code { get; set; }
        public ViolationType? ViolationType { get; set; }
        public ViolationCriteria? ViolationCriteria { get; set; }
        public bool ShowAlert { get; set; }

        public ValidationResult(){}

        public ValidationResult(ResultType type, string message)
        {
            Type = type;
            Message = message;
        }

        public ValidationResult(ResultType type, string message, int code)
        {
            Type = type;
            Message = message;
            Code = code;
        }

        public override string ToString()
        {
            return Message;
        }

        public string GetLogMessage()
        {
            return string.Format("Type: {0}, Code: {1}, CodeText: {2}, Message: {3}", Type, Code, CodeText, Message);
        }
    }

}
