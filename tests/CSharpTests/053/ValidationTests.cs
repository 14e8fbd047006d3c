/*
 * Checks ValidatableEntityBase through a small entity whose ValidationMethod adds an error for a
 * missing name and a warning for more than 12 hours. The tests show that IsValid and HasError
 * rerun the check each time and clear the earlier results first. Only errors make an entity
 * invalid.
 */
using Brinofen.Common.Domain;
using Xunit;

namespace LiveLink.Tests.BrinofenCommon
{
    public class ValidationTests
    {
        private class Shift : ValidatableEntityBase
        {
            public string Name { get; set; }
            public int Hours { get; set; }

            /// <summary>
            /// The base finds this method through the attribute even though it is private. The
            /// method only appends, so the results reflect the current run.
            /// </summary>
            [ValidationMethod]
            private void Check()
            {
                if (string.IsNullOrEmpty(Name)) ValidationResults.Add(new ValidationResult(ValidationResult.ResultType.Error, "name missing"));
                if (Hours > 12) ValidationResults.Add(new ValidationResult(ValidationResult.ResultType.Warning, "long shift"));
            }
        }

        [Fact]
        public void IsValid_FailsOnErrorsButNotOnWarnings_AndStartsAfreshEachRun()
        {
            var shift = new Shift { Hours = 14 };
            Assert.False(shift.IsValid());
            // 14 hours and no name give one error plus one warning.
            Assert.Equal(2, shift.ValidationResults.Count);

            shift.Name = "Late";
            Assert.True(shift.IsValid());
            // After the name is fixed, a rerun leaves only the warning, and IsValid is true.
            var warning = Assert.Single(shift.ValidationResults);
            Assert.Equal(ValidationResult.ResultType.Warning, warning.Type);
        }

        [Fact]
        public void HasError_ForgetsAnErrorOnceItIsCorrected()
        {
            var shift = new Shift { Hours = 8 };
            Assert.True(shift.HasError());

            shift.Name = "Late";
            // HasError also revalidates. After the fix the list is empty, because 8 hours raise no
            // warning.
            Assert.False(shift.HasError());
            Assert.Empty(shift.ValidationResults);
        }
    }
}
