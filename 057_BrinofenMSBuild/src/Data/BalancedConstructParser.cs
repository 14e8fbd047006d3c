/*
 * Finds balanced open/close delimiter pairs in ParseString and returns the span of each pair.
 * Parse walks the string once and counts lines. It pushes a StringRange for each accepted open and
 * pops the innermost one at each close, so ranges come back in closing order, inner before outer.
 * Opens that are never closed are dropped, and closes with nothing open are ignored.
 */
using System;
using System.Collections.Generic;
namespace Brinofen.MSBuild.Data {
    public class BalancedConstructParser {
        private StringRange _lastOnStack;
        public BalancedConstructParser(string openConstruct, string closeConstruct) {
            this.OneConstructPerLine = false;
            this.OpenConstruct = openConstruct;
            this.CloseConstruct = closeConstruct;
        }
        public bool OneConstructPerLine { get; set; }
        public string OpenConstruct { get; set; }
        public string CloseConstruct { get; set; }
        public string ParseString { get; set; }
        public List<StringRange> Parse() {
            int currentLine = 0;
            List<StringRange> constructRanges = new List<StringRange>();
            if (string.IsNullOrEmpty(this.ParseString)) {
                return constructRanges;
            }
            Stack<StringRange> cStack = new Stack<StringRange>();
            for (int i = 0; (i < this.ParseString.Length); i = (i + 1)) {
                if (this.IsAtConstruct(System.Environment.NewLine, i)) {
                    currentLine++;
                }
                // Open is tested before close, so if both delimiters are the same string, every
                // occurrence counts as an open.
                if (this.IsAtConstruct(this.OpenConstruct, i)) {
                    if (this.ValidateOpenConstruct(currentLine, cStack)) {
                        this._lastOnStack = new StringRange(i, -1, currentLine);
                        cStack.Push(this._lastOnStack);
                    }
                } else if (((cStack.Count > 0) && this.IsAtConstruct(this.CloseConstruct, i))) {
                    StringRange open = cStack.Pop();
                    this._lastOnStack = null;
                    // EndIndex is exclusive: it points one past the close delimiter.
                    open.EndIndex = (i + this.CloseConstruct.Length);
                    constructRanges.Add(open);
                }
            }
            return constructRanges;
        }
        internal bool ValidateOpenConstruct(int currentLine, Stack<StringRange> cStack) {
            bool isValid = true;
            // With OneConstructPerLine, a new open is refused while the last pushed open is on the
            // same line and still unclosed; e.g. '{{a}}' on one line yields only the range 0 to 4,
            // and the final '}' meets an empty stack.
            if ((this.OneConstructPerLine && (this._lastOnStack != null))) {
                isValid = (this._lastOnStack.StartLineNumber < currentLine);
            }
            return isValid;
        }
        internal bool IsAtConstruct(string construct, int i) {
            if (((i + construct.Length) 
                        > this.ParseString.Length)) {
                return false;
            }
            if ((this.ParseString.Substring(i, construct.Length) == construct)) {
                return true;
            }
            return false;
        }
    }
}
