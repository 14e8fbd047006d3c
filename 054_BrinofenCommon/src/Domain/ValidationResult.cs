/*
 * One validation outcome: a Warning or Error type with a message and an optional code.
 */
namespace Brinofen.Common.Domain
{
    /// <summary>
    /// Inherits EntityBase equality with null Items, so == and Equals treat any two results as
    /// equal.
    /// </summary>
    public class ValidationResult : EntityBase
    {
        public ValidationResult()
        {
        }

        public ValidationResult(ResultType type, string message)
        {
            this.Type = type;
            this.Message = message;
        }

        #region Public Properties

        public ResultType Type { get; set; }

        public string Message { get; set; }

        public string Code { get; set; }

        #endregion

        #region Public Methods

        public override string ToString()
        {
            return Message;
        }

        #endregion

        #region Types

        public enum ResultType
        {
            Warning = 10,
            Error = 20
        }

        #endregion
    }
}
