using System;
using System.Collections;
using System.Collections.Generic;
using System.Text.RegularExpressions;
namespace Brinofen.MSBuild.Data {
    public class SqlBatchParser {
        private const string BatchSep = "GO";
        private string _sqlBatch;
        public SqlBatchParser() {
        }
        public SqlBatchParser(string sqlBatch) {
            this.SqlBatch = sqlBatch;
        }
        /// <summary>
        /// Each form needs GO next to a line break or space, so GO inside a word such as GOTO or
        /// CATEGORY is not a separator unless it meets one of these shapes.
        /// </summary>
        private string[] _batchSepPerms = new string[] {
            "\r\nGO ",
            "\r\nGO\r\n",
            " GO\r\n",
            "\r\nGO"
            };
        public string SqlBatch {
            get {
                return this._sqlBatch;
            }
            set {
                this._sqlBatch = value;
                // Line endings are made CRLF first because every separator form below and the
                // single-line comment end are written with \r\n.
                this.NormaliseLineEndings();
                // Repeated GO lines, even with blank lines between, collapse to one separator so
                // no empty batch is produced between them.
                Regex rx = new Regex("GO[\\n\\s]*GO", RegexOptions.IgnoreCase);
                this._sqlBatch = rx.Replace(this._sqlBatch, "\r\nGO\r\n");
            }
        }
        public string[] Parse() {
            List<string> sqlToExec = new List<string>();
            StringRange lastBatchSep = new StringRange(0, 0);
            List<StringRange> CommentRanges = this.GetCommentRanges();
            List<StringRange> _BatchSepMatchRanges = GetBatchSepMatches(this._batchSepPerms, this.SqlBatch);
            foreach (StringRange batchSep in _BatchSepMatchRanges) {
                // A match starting before the previous separator ends overlaps it (for example "
                // GO\r\n" and "\r\nGO" sharing the same GO) and is dropped.
                if ((!this.IsBatchSeparatorInsideComment(batchSep, CommentRanges) && (batchSep.StartIndex > lastBatchSep.EndIndex))) {
                    sqlToExec.Add(ReadToMatch(this.SqlBatch, lastBatchSep.EndIndex, batchSep.StartIndex));
                    lastBatchSep = batchSep;
                }
            }
            // Text after the last separator becomes the final batch; with no separator at all the
            // whole script is one batch.
            if ((lastBatchSep.EndIndex < this.SqlBatch.Length)) {
                sqlToExec.Add(this.SqlBatch.Substring(lastBatchSep.EndIndex, (this.SqlBatch.Length - lastBatchSep.EndIndex)));
            }
            return sqlToExec.ToArray();
        }
        private void NormaliseLineEndings() {
            string sBatch;
            // CRLF is parked under a placeholder so bare LF can be widened without turning CRLF
            // into CR CR LF.
            sBatch = this._sqlBatch.Replace("\r\n", "__crlf__");
            sBatch = sBatch.Replace("\n", "\r\n");
            sBatch = sBatch.Replace("__crlf__", "\r\n");
            this._sqlBatch = sBatch;
        }
        private bool IsBatchSeparatorInsideComment(StringRange batchSep, List<StringRange> commentRanges) {
            foreach (StringRange comment in commentRanges) {
                if (comment.IsInRange(batchSep)) {
                    return true;
                }
            }
            return false;
        }
        private List<StringRange> GetCommentRanges() {
            List<StringRange> commentRanges = new List<StringRange>();
            commentRanges.AddRange(this.GetSingleLineCommentRanges());
            commentRanges.AddRange(this.GetMultiLineCommentRanges());
            return commentRanges;
        }
        private List<StringRange> GetSingleLineCommentRanges() {
            // A -- comment runs to the next CRLF; a second -- on the same line is not treated as a
            // new comment.
            BalancedConstructParser cp = new BalancedConstructParser("--", "\r\n");
            cp.ParseString = this.SqlBatch;
            cp.OneConstructPerLine = true;
            List<StringRange> r = cp.Parse();
            return r;
        }
        private List<StringRange> GetMultiLineCommentRanges() {
            BalancedConstructParser cp = new BalancedConstructParser("/*", "*/");
            cp.ParseString = this.SqlBatch;
            List<StringRange> r = cp.Parse();
            return r;
        }
        private void MatchRecursive(Regex re, List<StringRange> result) {
            Match m = re.Match(this.SqlBatch);
            while (m.Success) {
                result.Add(new StringRange(m.Index, (m.Index + m.Length)));
                m = re.Match(this.SqlBatch, (m.Index + m.Length));
            }
        }
        private static List<StringRange> GetBatchSepMatches2(string sql) {
            List<StringRange> ranges = new List<StringRange>();
            Regex re = new Regex("( GO)|(\nGO)", RegexOptions.IgnoreCase);
            foreach (Match match in re.Matches(sql)) {
                ranges.Add(new StringRange(match.Index, (match.Index + match.Length)));
            }
            ranges.Sort(StartIndexComparer);
            return ranges;
        }
        private static List<StringRange> GetBatchSepMatches(string[] batchSepParams, string sql) {
            List<StringRange> ranges = new List<StringRange>();
            ArrayList found = new ArrayList();
            foreach (string param in batchSepParams) {
                // Matching is case-insensitive under the current culture, so "go" also separates
                // batches.
                int i = sql.IndexOf(param, StringComparison.CurrentCultureIgnoreCase);
                while ((i > -1)) {
                    // Several forms can match at the same index; only the first one found there is
                    // kept.
                    if ((!found.Contains(i))) {
                        ranges.Add(new StringRange(i, (i + param.Length)));
                        found.Add(i);
                    }
                    i = sql.IndexOf(param, (i + param.Length), StringComparison.CurrentCultureIgnoreCase);
                }
            }
            // Ranges come from separate searches per form, so they are sorted to let Parse walk
            // them in script order.
            ranges.Sort(StartIndexComparer);
            return ranges;
        }
        private static int StartIndexComparer(StringRange a, StringRange b) {
            return a.StartIndex.CompareTo(b.StartIndex);
        }
        private static string ReadToMatch(string search, int startAt, int matchIndex) {
            return search.Substring(startAt, (matchIndex - startAt));
        }
    }
}
