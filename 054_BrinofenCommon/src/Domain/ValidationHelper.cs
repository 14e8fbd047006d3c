/*
 * Runs the validation passes for any IValidatable. Methods tagged with ValidationMethodAttribute
 * are invoked by reflection, then the property and class attribute passes run, and the verdict is
 * read back from the subject's ValidationResults.
 */
using System;
using System.Reflection;

namespace Brinofen.Common.Domain
{
    class ValidationHelper
    {
        #region NET_VERSION_GREATER_THAN_2_0
        public static bool ValidateAll(IValidatable subject)
        {
            ValidateMethods(subject);
            ValidatePropertyAttributes(subject);
            ValidateClassAttributes(subject);

            //If all the ValidationResults are passed(no error) return true;
            bool valid = true;
            // Only entries of type Error fail the check; Warnings leave the result true, and an
            // empty list counts as valid.
            subject.ValidationResults.ForEach(x =>
            {
                if (x.Type == ValidationResult.ResultType.Error)
                    valid = false;
            });
            return valid;
        }

        public static void ValidateClassAttributes(IValidatable subject)
        {
            if (subject == null)
                return;

            throw new NotImplementedException("ValidateClassAttributes method needs to be coded for 2.0 framework.");
        }

        public static void ValidatePropertyAttributes(IValidatable subject)
        {
            throw new NotImplementedException("ValidatePropertyAttributes method needs to be coded for 2.0 framework.");
        }

        public static void ValidateMethods(IValidatable subject)
        {
            // Only non-public instance methods are searched, so a public method carrying the
            // attribute is never run.
            MethodInfo[] methodInfos = subject.GetType().GetMethods(BindingFlags.NonPublic
                | BindingFlags.Instance);

            foreach (var methodInfo in methodInfos)
            {
                object[] attributes = methodInfo.GetCustomAttributes(typeof(ValidationMethodAttribute), false);
                if (attributes.Length > 0)
                {
                    // Invoked with no arguments, so tagged methods must be parameterless; an
                    // exception inside one arrives wrapped in TargetInvocationException.
                    methodInfo.Invoke(subject, null);
                }
            }
        }
        #endregion
    }
}
