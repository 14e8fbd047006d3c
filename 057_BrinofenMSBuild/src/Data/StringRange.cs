using System;

namespace Brinofen.MSBuild.Data
{
    /// <summary>
    /// Stores a start and end index for a section of a string
    /// </summary>
    public class StringRange
    {
        /// <summary>
        /// A value of -1 means an index is not set; both range checks throw until start and end are
        /// given.
        /// </summary>
        private Int32 _start = -1;
        private Int32 _end = -1;
        private Int32 _startLineNumber = -1;

        public StringRange()
        {
        }
        public StringRange(Int32 startIndex, Int32 endIndex)
        {
            _start = startIndex;
            _end = endIndex;
        }
        public StringRange(Int32 startIndex, Int32 endIndex, Int32 startLineNumber)
        {
            _start = startIndex;
            _end = endIndex;
            _startLineNumber = startLineNumber;
        }
        /// <summary>
        /// Line number where this string starts (zero based)
        /// </summary>
        public Int32 StartLineNumber
        {
            get { return _startLineNumber; }
            set { _startLineNumber = value; }
        }
        /// <summary>
        /// Start index of the range.
        /// </summary>
        public Int32 StartIndex
        {
            get { return _start; }
            set { _start = value; }
        }

        /// <summary>
        /// End index of the range
        /// </summary>
        public Int32 EndIndex
        {
            get { return _end; }
            set { _end = value; }
        }
        /// <summary>
        /// Whether this range is completely inside the current range.
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public Boolean IsInRange(StringRange val)
        {
            if (this.StartIndex == -1 || this.EndIndex == -1)
            {
                throw new InvalidOperationException("Start and end indexes must be defined.");
            }
            // Both comparisons are strict, so a range sharing either boundary is not inside. For
            // example, 2..8 is inside 1..9 but not inside 2..9.
            return (val.StartIndex > this.StartIndex && val.EndIndex < this.EndIndex);
        }
        /// <summary>
        /// Whether the passed in index is in range.
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public Boolean IsInRange(Int32 val)
        {
            if (this.StartIndex == -1 || this.EndIndex == -1)
            {
                throw new InvalidOperationException("Start and end indexes must be defined.");
            }
            // Both ends are excluded: for a range 5..10, only 6 through 9 are in range.
            return (val > this.StartIndex && val < this.EndIndex);
        }
    }
}
