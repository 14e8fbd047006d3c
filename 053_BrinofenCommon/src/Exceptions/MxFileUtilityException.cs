using System;
using System.Runtime.Serialization;

namespace Brinofen.Common.Exceptions
{
    /// <summary>
    /// Thrown by FileUtility; FileName is the file or folder it was working on.
    /// </summary>
    [Serializable]
    public class MxFileUtilityException : MxException
    {
        public MxFileUtilityException(string message, string fileName) : base(message)
        {
            FileName = fileName;
        }

        protected MxFileUtilityException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        public string FileName { get; private set; }
    }
}
