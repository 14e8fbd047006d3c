// Stands in for SQL Server: runs the T-SQL of one session on the SQLite file (Mono.Data.Sqlite),
// after only the rewrites the program's own statements need ([dbo]. prefixes, WITH (NOLOCK),
// GETDATE(), NEWID(), ISNULL, TOP n, SCOPE_IDENTITY(), CONVERT, DATEPART, DATENAME, LEFT, RIGHT, UPDATE ... FROM, IDENTITY columns,
// the options around CREATE TABLE/INDEX, the guards on the catalog; a trigger of plain statements
// becomes a row trigger), and the Sybase statements of the MICROS 3700 import (owners micros. and custom.,
// IF ... THEN ... END IF, KEY JOIN on the Sybase catalog, DEFAULT AUTOINCREMENT, IFNULL of three
// arguments, SELECT name = expression). While SET PARSEONLY or NOEXEC is on, statements are only compiled.
// What SQLite cannot run (WHILE loops, other triggers, functions, column alterations, unknown
// procedures) is answered with a count of 0.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    class Result
    {
        public List<string> Names, Types;
        public List<object[]> Rows;
        public int Count = -1, ErrorNumber;
        public byte CurCmd;
        public string Error;
    }

    class SqlRunner : IDisposable
    {
        public static string DbFile;
        const RegexOptions I = RegexOptions.IgnoreCase | RegexOptions.Singleline;
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        readonly SqliteConnection db;
        readonly int spid;
        int txDepth;
        bool parseOnly, noExec; // SET PARSEONLY / SET NOEXEC of the session: statements are only compiled
        Dictionary<string, object> vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        readonly Dictionary<string, string> declared = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        // The catalog the program's guards read, as views over SQLite's own (systable to sysusertype: the Sybase catalog of the MICROS 3700 database).
        const string Catalog = @"
CREATE TEMP VIEW sysobjects AS SELECT name COLLATE NOCASE AS id, name COLLATE NOCASE AS name, CASE type WHEN 'table' THEN 'U' WHEN 'trigger' THEN 'TR' ELSE 'V' END AS xtype, CASE type WHEN 'table' THEN 'U' WHEN 'trigger' THEN 'TR' ELSE 'V' END AS type, NULL AS parent_obj
  FROM main.sqlite_master WHERE type IN ('table','view','trigger') AND name NOT LIKE 'sqlite%' AND name NOT IN ('sysdatabases','sysprocedures')
  UNION ALL SELECT name, name, 'P', 'P', NULL FROM main.sysprocedures;
CREATE TEMP VIEW sys_objects AS SELECT id AS object_id, name, type FROM sysobjects;
CREATE TEMP VIEW syscolumns AS SELECT m.name COLLATE NOCASE AS id, c.name COLLATE NOCASE AS name FROM main.sqlite_master m JOIN pragma_table_info(m.name) c WHERE m.type = 'table';
CREATE TEMP VIEW sysindexes AS SELECT tbl_name COLLATE NOCASE AS id, name COLLATE NOCASE AS name FROM main.sqlite_master WHERE type = 'index';
CREATE TEMP VIEW INFORMATION_SCHEMA_TABLES AS SELECT 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE xtype WHEN 'U' THEN 'BASE TABLE' ELSE 'VIEW' END AS TABLE_TYPE FROM sysobjects WHERE xtype IN ('U', 'V');
CREATE TEMP VIEW INFORMATION_SCHEMA_COLUMNS AS SELECT 'dbo' AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME, c.name COLLATE NOCASE AS COLUMN_NAME,
  trim(substr(c.type, 1, instr(c.type || '(', '(') - 1)) COLLATE NOCASE AS DATA_TYPE,
  CASE WHEN instr(c.type, '(') > 0 THEN CAST(substr(c.type, instr(c.type, '(') + 1) AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH,
  CASE c.""notnull"" WHEN 1 THEN 'NO' ELSE 'YES' END AS IS_NULLABLE
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) c WHERE m.type = 'table';
CREATE TEMP VIEW systable AS SELECT name COLLATE NOCASE AS table_id, name COLLATE NOCASE AS table_name FROM main.sqlite_master WHERE type = 'table';
CREATE TEMP VIEW syscolumn AS SELECT m.name COLLATE NOCASE AS table_id, c.name COLLATE NOCASE AS column_name, c.type COLLATE NOCASE AS domain_id, NULL AS user_type FROM main.sqlite_master m JOIN pragma_table_info(m.name) c WHERE m.type = 'table';
CREATE TEMP VIEW sysindex AS SELECT tbl_name COLLATE NOCASE AS table_id, name COLLATE NOCASE AS index_name FROM main.sqlite_master WHERE type = 'index';
CREATE TEMP VIEW sysdomain AS SELECT DISTINCT domain_id, domain_id AS domain_name FROM syscolumn;
CREATE TEMP VIEW sysusertype AS SELECT NULL AS type_id, NULL AS type_name WHERE 0;";

        public static void Init(string file)
        {
            DbFile = file;
            SqliteFunction.RegisterFunction(typeof(ConvertFunction));
            SqliteFunction.RegisterFunction(typeof(DateAddFunction));
            SqliteFunction.RegisterFunction(typeof(DatePartFunction));
            SqliteFunction.RegisterFunction(typeof(DateNameFunction));
            SqliteFunction.RegisterFunction(typeof(PowerFunction));
            SqliteFunction.RegisterFunction(typeof(IsBitFunction));
            SqliteFunction.RegisterFunction(typeof(NewIdFunction));
            SqliteFunction.RegisterFunction(typeof(IfNullFunction));
            using (var c = new SqliteConnection("Data Source=" + file + ";Version=3;"))
            {
                c.Open();
                using (var cmd = c.CreateCommand())
                {
                    // CREATE DATABASE and CREATE PROCEDURE are kept here, beside the program's tables.
                    cmd.CommandText = "PRAGMA journal_mode=WAL; CREATE TABLE IF NOT EXISTS sysdatabases(name TEXT PRIMARY KEY COLLATE NOCASE);" +
                                      "INSERT OR IGNORE INTO sysdatabases VALUES ('master');" +
                                      "CREATE TABLE IF NOT EXISTS sysprocedures(name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT);";
                    cmd.ExecuteNonQuery();
                }
            }
        }

        public SqlRunner(int spid)
        {
            this.spid = spid;
            // Each session opens its own SQLite connection on the shared file. A session that
            // waits more than 10000 ms for another session's write lock gets a busy error, which
            // Fail reports as 50000. SQL Server, by default, waits on a lock without limit.
            db = new SqliteConnection("Data Source=" + DbFile + ";Version=3;");
            db.Open();
            using (var cmd = db.CreateCommand())
            {
                cmd.CommandText = "PRAGMA busy_timeout=10000;" + Catalog;
                cmd.ExecuteNonQuery();
            }
        }

        public void Dispose() { db.Dispose(); }

        public void Reset()
        {
            Rollback();
            vars.Clear();
            declared.Clear();
            parseOnly = noExec = false;
        }

        public void Begin() { if (txDepth++ == 0) Exec("BEGIN"); }
        public void Commit(bool all) { if (txDepth > 0 && (all || txDepth == 1)) { txDepth = 0; Exec("COMMIT"); } else if (txDepth > 0) txDepth--; }
        public void Rollback()
        {
            if (txDepth == 0) return;
            txDepth = 0;
            try { Exec("ROLLBACK"); } catch (SqliteException) { } // SQLite may have ended it already
        }

        void Exec(string sql)
        {
            using (var cmd = db.CreateCommand()) { cmd.CommandText = sql; cmd.ExecuteNonQuery(); }
        }

        /// <summary>Runs a batch; parameters (by name without @) are its variables and get the output values back.</summary>
        public List<Result> Run(string sql, Dictionary<string, object> parameters)
        {
            vars = parameters ?? new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            var results = new List<Result>();
            List<Node> nodes;
            try { int i = 0; nodes = ParseList(Tokenize(sql), ref i, false); }
            catch (Exception e) { results.Add(Fail(e)); return results; }
            foreach (var n in nodes)
                if (!Exec(n, results)) break; // an error ends the batch
            return results;
        }

        public List<Result> RunProcedure(string name, Dictionary<string, object> args)
        {
            name = CleanName(name);
            string header = null, body = null;
            using (var cmd = db.CreateCommand())
            {
                cmd.CommandText = "SELECT params, body FROM sysprocedures WHERE name = @n";
                cmd.Parameters.AddWithValue("@n", name);
                using (var r = cmd.ExecuteReader())
                    if (r.Read()) { header = r.GetString(0); body = r.GetString(1); }
            }
            // An unknown procedure is answered with a count of 0, and the batch goes on. SQL
            // Server raises error 2812 (could not find stored procedure) instead.
            if (body == null) return new List<Result> { NotRun("procedure " + name + " is not kept by the stand-in") };
            var caller = vars;
            var local = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            var formal = SplitTopLevel(header.Trim().TrimStart('(').TrimEnd(')'))
                .Select(d => Regex.Match(d, @"@(\w+)[^=]*?(?:=\s*(.+?))?\s*(OUT|OUTPUT)?\s*$", I)).Where(m => m.Success).ToList();
            for (int k = 0; k < formal.Count; k++)
            {
                object value;
                string pname = formal[k].Groups[1].Value;
                local[pname] = args.TryGetValue(pname, out value) || args.TryGetValue("p" + (k + 1), out value) ? value
                             : formal[k].Groups[2].Success ? Scalar(formal[k].Groups[2].Value) : null;
                // A datetime parameter holds a date, whatever text the caller passed for it.
                if (local[pname] is string && Regex.IsMatch(formal[k].Value, @"^\s*@\w+\s+(small)?datetime", I)) local[pname] = ConvertValue("datetime", local[pname], null);
            }
            var results = Run(body, local);
            foreach (var m in formal.Where(m => m.Groups[3].Success)) args[m.Groups[1].Value] = local[m.Groups[1].Value];
            vars = caller;
            return results;
        }

        // ---- parsing: statements, IF/ELSE, BEGIN...END ----

        class Tok { public int S, E, D; public string W; }
        class Node { public string Kind, Text; public Node Then, Else; public List<Node> Body; }
        string src;
        List<Tok> toks;

        List<Tok> Tokenize(string s)
        {
            src = s;
            var list = new List<Tok>();
            int i = 0, depth = 0;
            while (i < s.Length)
            {
                char c = s[i], next = i + 1 < s.Length ? s[i + 1] : '\0';
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && next == '-') { while (i < s.Length && s[i] != '\n') i++; continue; }
                if (c == '/' && next == '*') { int end = s.IndexOf("*/", i + 2, StringComparison.Ordinal); i = end < 0 ? s.Length : end + 2; continue; }
                int start = i;
                if (c == '\'' || (c == 'N' || c == 'n') && next == '\'')
                {
                    i += c == '\'' ? 1 : 2;
                    while (i < s.Length && !(s[i] == '\'' && (i + 1 >= s.Length || s[i + 1] != '\''))) i += s[i] == '\'' ? 2 : 1;
                    i++;
                }
                else if (c == '[' || c == '"') { int end = s.IndexOf(c == '[' ? ']' : '"', i + 1); i = end < 0 ? s.Length : end + 1; }
                else if (char.IsLetterOrDigit(c) || c == '_' || c == '@' || c == '#' || c == '$') { while (i < s.Length && (char.IsLetterOrDigit(s[i]) || "_@#$".IndexOf(s[i]) >= 0)) i++; }
                else i++;
                if (c == ')') depth--;
                list.Add(new Tok { S = start, E = Math.Min(i, s.Length), D = depth, W = s.Substring(start, Math.Min(i, s.Length) - start).ToUpperInvariant() });
                if (c == '(') depth++;
            }
            return toks = list;
        }

        string Text(int from, int to) { return from > to ? "" : src.Substring(toks[from].S, toks[to].E - toks[from].S); }
        string W(int i) { return i >= 0 && i < toks.Count ? toks[i].W : ""; }

        List<Node> ParseList(List<Tok> t, ref int i, bool untilEnd)
        {
            var list = new List<Node>();
            while (i < t.Count)
            {
                if (t[i].W == ";") { i++; continue; }
                if (untilEnd && t[i].W == "END") { i++; break; }
                list.Add(ParseStatement(t, ref i));
            }
            return list;
        }

        Node ParseStatement(List<Tok> t, ref int i)
        {
            string first = t[i].W;
            if (first == "IF" || first == "WHILE")
            {
                int from = ++i;
                while (i < t.Count && !(t[i].D == 0 && (StartsStatement(i, "IF") || t[i].W == "THEN"))) i++;
                var n = new Node { Kind = first, Text = Text(from, i - 1) };
                if (W(i) == "THEN") // Sybase: IF condition THEN statements END IF
                {
                    i++;
                    n.Then = new Node { Kind = "BLOCK", Body = ParseList(t, ref i, true) };
                    if (W(i) == "IF") i++;
                    return n;
                }
                if (i < t.Count) n.Then = ParseStatement(t, ref i);
                if (W(i) == "ELSE") { i++; if (i < t.Count) n.Else = ParseStatement(t, ref i); }
                return n;
            }
            if (first == "BEGIN" && !new[] { "TRAN", "TRANSACTION", "TRY", "CATCH", "DISTRIBUTED" }.Contains(W(i + 1)))
            {
                i++;
                return new Node { Kind = "BLOCK", Body = ParseList(t, ref i, true) };
            }
            int start = i;
            if ((first == "CREATE" || first == "ALTER") && new[] { "PROCEDURE", "PROC", "FUNCTION", "TRIGGER", "VIEW" }.Contains(W(i + 1)))
                i = t.Count; // the rest of the batch is its body
            else
            {
                int caseDepth = 0;
                bool source = false;
                for (i++; i < t.Count; i++)
                {
                    string w = t[i].W;
                    if (t[i].D > 0) continue;
                    if (w == ";") break;
                    if (w == "CASE") caseDepth++;
                    else if (w == "END") { if (caseDepth == 0) break; caseDepth--; }
                    else if (w == "ELSE") { if (caseDepth == 0) break; }
                    else if (first == "INSERT" && !source && (w == "VALUES" || w == "SELECT")) source = true;
                    else if (StartsStatement(i, first)) break;
                }
            }
            var node = new Node { Kind = "SQL", Text = Text(start, i - 1) };
            if (W(i) == ";") i++;
            return node;
        }

        /// <summary>Whether the word at i begins a new statement inside one that began with <paramref name="first"/>.</summary>
        bool StartsStatement(int i, string first)
        {
            string prev = W(i - 1);
            switch (W(i))
            {
                case "SELECT": return !new[] { "UNION", "ALL", "EXCEPT", "INTERSECT", "AS" }.Contains(prev) && !(first == "WITH" && prev == ")"); // WITH cte AS (...) SELECT is one statement
                case "INSERT": case "UPDATE": case "DELETE": case "TRUNCATE": case "MERGE": return !new[] { "ON", "FOR", "AFTER", "OF", "," }.Contains(prev);
                case "SET": return first != "UPDATE" && first != "ALTER" && prev != "DELETE" && prev != "UPDATE";
                case "ALTER": case "DROP": return first != "ALTER";
                case "CREATE": case "IF": case "WHILE": case "BEGIN": case "COMMIT": case "ROLLBACK": case "EXEC": case "EXECUTE":
                case "DECLARE": case "PRINT": case "RETURN": case "USE": case "GRANT": case "RAISERROR": return true;
                default: return false;
            }
        }

        // ---- running ----

        bool Exec(Node n, List<Result> results)
        {
            switch (n.Kind)
            {
                case "BLOCK": return n.Body.All(b => Exec(b, results));
                case "WHILE":
                    Log.Write(spid, "  while " + n.Text);
                    // The loop is logged and skipped: its body never runs and the batch continues,
                    // whereas SQL Server runs the loop.
                    results.Add(NotRun("WHILE loop"));
                    return true;
                case "IF":
                    Result failure;
                    bool? condition = Condition(n.Text, out failure);
                    Log.Write(spid, "  if " + n.Text.Trim() + (condition == null ? "" : " -> " + condition));
                    if (failure != null) { Log.Write(spid, "  -> " + Describe(failure)); results.Add(failure); return false; }
                    // When SQLite cannot evaluate the condition for a reason other than a missing
                    // table or column, neither branch runs and a count of 0 is answered. SQL
                    // Server would take one branch or raise the error.
                    if (condition == null) { results.Add(NotRun("IF condition")); return true; }
                    var branch = condition.Value ? n.Then : n.Else;
                    return branch == null || Exec(branch, results);
                default:
                    var r = Statement(n.Text.Trim());
                    results.AddRange(r);
                    return r.All(x => x.Error == null);
            }
        }

        /// <summary>The IF condition on SQLite: a missing table or column is an error, as on SQL Server; other failures leave it unevaluated.</summary>
        bool? Condition(string condition, out Result failure)
        {
            failure = null;
            try { return Convert.ToInt64(Query("SELECT CASE WHEN " + Rewrite(condition) + " THEN 1 ELSE 0 END").Rows[0][0]) == 1; }
            catch (Exception e)
            {
                var r = Fail(e);
                if (r.ErrorNumber == 208 || r.ErrorNumber == 207) failure = r;
                return null;
            }
        }

        object Scalar(string expression)
        {
            var rows = Query("SELECT " + Rewrite(expression)).Rows;
            return rows.Count > 0 ? rows[0][0] : null;
        }

        List<Result> Statement(string s)
        {
            Log.Write(spid, "  sql: " + s);
            Result r;
            try { r = Dispatch(s); }
            catch (Exception e) { r = Fail(e); }
            if (r == null) return nested; // a procedure call: its statements logged themselves
            Log.Write(spid, "  -> " + Describe(r));
            return new List<Result> { r };
        }

        List<Result> nested;

        Result Dispatch(string s)
        {
            string u = Regex.Replace(s, @"\s+", " ").ToUpperInvariant();
            Match m;
            if ((m = Regex.Match(u, @"^SET (PARSEONLY|NOEXEC) (ON|OFF)$")).Success)
            {
                if (m.Groups[1].Value == "PARSEONLY") parseOnly = m.Groups[2].Value == "ON"; else noExec = m.Groups[2].Value == "ON";
                return Done();
            }
            if ((parseOnly || noExec) && Regex.IsMatch(u, @"^(BEGIN (TRAN|TRANSACTION)\b|COMMIT|ROLLBACK)")) return Done();
            if (Regex.IsMatch(u, @"^BEGIN (TRAN|TRANSACTION)\b")) { Begin(); return Done(); }
            if (u.StartsWith("COMMIT")) { Commit(false); return Done(); }
            if (u.StartsWith("ROLLBACK")) { Rollback(); return Done(); }
            if ((m = Regex.Match(s, @"^SET\s+@(\w+)\s*=\s*(.*)$", I)).Success) { vars[m.Groups[1].Value] = Scalar(m.Groups[2].Value); return Done(); }
            // The declared type is kept only to label the columns of SELECT @v. Values are not
            // converted to it, so DECLARE @n int = '5' holds the text '5' here, where SQL Server
            // holds the integer 5.
            if ((m = Regex.Match(s, @"^DECLARE\s+@(\w+)\s+(?:AS\s+)?([^=]*?)\s*(?:=\s*(.*))?$", I)).Success)
            {
                declared[m.Groups[1].Value] = m.Groups[2].Value;
                vars[m.Groups[1].Value] = m.Groups[3].Success ? Scalar(m.Groups[3].Value) : null;
                return Done();
            }
            // These statements do nothing here. USE switches no database, because every table
            // lives in the one SQLite file. PRINT sends no message. Other SET options, such as
            // NOCOUNT or XACT_ABORT, are ignored, so counts are still answered.
            if (Regex.IsMatch(u, @"^(SET|USE|PRINT|GRANT|DBCC|ALTER DATABASE|CHECKPOINT)\b")) return Done();
            if ((m = Regex.Match(s, @"^CREATE\s+DATABASE\s+\[?([^\]\s]+)", I)).Success)
            {
                if (Query("SELECT name FROM sysdatabases WHERE name = '" + m.Groups[1].Value.Replace("'", "''") + "'").Rows.Count > 0)
                    return new Result { Error = "Database '" + m.Groups[1].Value + "' already exists. Choose a different database name.", ErrorNumber = 1801 };
                // CREATE DATABASE only records the name. No separate database is made, so tables
                // created for it land in the same file as all others.
                return Sqlite(s, "INSERT INTO sysdatabases VALUES ('" + m.Groups[1].Value.Replace("'", "''") + "')", false);
            }
            // The procedure is only stored as text, and its body is not parsed or checked until
            // EXEC runs it. SQL Server's CREATE PROCEDURE reports a syntax error in the body at
            // once.
            if ((m = Regex.Match(s, @"^(?:CREATE|ALTER)\s+PROC(?:EDURE)?\s+([\[\]\w.]+)(.*?)\bAS\b(.*)$", I)).Success)
            {
                return Sqlite(s, "INSERT OR REPLACE INTO sysprocedures VALUES ('" + CleanName(m.Groups[1].Value).Replace("'", "''") + "', '"
                                 + m.Groups[2].Value.Replace("'", "''") + "', '" + m.Groups[3].Value.Replace("'", "''") + "')", false);
            }
            if ((m = Regex.Match(s, @"^DROP\s+PROC(?:EDURE)?\s+([\[\]\w.]+)", I)).Success)
                return Sqlite(s, "DELETE FROM sysprocedures WHERE name = '" + CleanName(m.Groups[1].Value).Replace("'", "''") + "'", false);
            if ((m = Regex.Match(s, @"^EXEC(?:UTE)?\s+(?:@\w+\s*=\s*)?([\[\]\w.#]+)\s*(.*)$", I)).Success)
            {
                var args = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                var list = SplitTopLevel(m.Groups[2].Value);
                for (int k = 0; k < list.Count; k++)
                {
                    var a = Regex.Match(list[k], @"^\s*(?:@(\w+)\s*=\s*)?(.*?)\s*$", I);
                    if (a.Groups[2].Value.Length > 0) args[a.Groups[1].Success ? a.Groups[1].Value : "p" + (k + 1)] = Scalar(a.Groups[2].Value);
                }
                nested = RunProcedure(m.Groups[1].Value, args);
                return null;
            }
            if ((m = Regex.Match(s, @"^CREATE\s+TRIGGER\s+([\[\]\w.]+)\s+ON\s+([\[\]\w.]+)\s+(?:FOR|AFTER)\s+(INSERT|UPDATE|DELETE)\s+AS\s(.*)$", I)).Success)
                return CreateTrigger(s, CleanName(m.Groups[1].Value), CleanName(m.Groups[2].Value), m.Groups[3].Value, m.Groups[4].Value);
            // INSTEAD OF triggers, triggers on several events, and every function are not created;
            // each is answered with a count of 0. A later call to such a function fails in SQLite
            // as an unknown function.
            if (Regex.IsMatch(u, @"^CREATE (TRIGGER|FUNCTION)\b")) return NotRun("triggers and functions");
            if (u.StartsWith("ALTER TABLE "))
            {
                if ((m = Regex.Match(s, @"^ALTER\s+TABLE\s+(\S+)\s+ADD\s+CONSTRAINT\s+\S+\s+DEFAULT\s*(.+?)\s+FOR\s+(\S+)\s*$", I)).Success)
                    return SetDefault(s, CleanName(m.Groups[1].Value), m.Groups[2].Value, CleanName(m.Groups[3].Value));
                // No key, foreign key or check is added, and an altered column keeps its type,
                // though SQL Server would enforce or apply them.
                if (Regex.IsMatch(u, @"\b(ADD CONSTRAINT|ALTER COLUMN|DROP CONSTRAINT)\b") || Regex.IsMatch(u, @"^ALTER TABLE \S+ (WITH \w+ )?ADD (PRIMARY|UNIQUE|FOREIGN|CHECK|CONSTRAINT)\b"))
                    return NotRun("constraints and column alterations");
                // Each column of ADD a, b becomes its own ADD COLUMN statement, run in turn and
                // stopping at the first error. Columns added before that error stay, whereas SQL
                // Server's single ALTER TABLE adds all or none.
                if ((m = Regex.Match(s, @"^(ALTER\s+TABLE\s+\S+\s+)ADD\s+(?!COLUMN\b)(.*)$", I)).Success)
                {
                    Result last = null;
                    foreach (var column in SplitTopLevel(m.Groups[2].Value))
                        if ((last = Sqlite(s, Rewrite(m.Groups[1].Value + "ADD COLUMN " + column), false)).Error != null) break;
                    return last;
                }
            }
            if ((m = Regex.Match(s, @"^SELECT\s+@\w+\s*=", I)).Success) return Assign(s);
            var r = Sqlite(s, Rewrite(s), true);
            if (r.Names != null && (m = Regex.Match(s, @"^SELECT\s+@(\w+)((?:\s*,\s*@\w+)*)\s*$", I)).Success)
                r.Types = Regex.Matches(s, @"@(\w+)").Cast<Match>().Select(v => declared.ContainsKey(v.Groups[1].Value) ? declared[v.Groups[1].Value] : "").ToList(); // SELECT @variable keeps its DECLAREd type
            return r;
        }

        /// <summary>CREATE TRIGGER n ON t FOR event AS body: an SQLite trigger for each row, the rows of inserted and deleted being the row's NEW and OLD.</summary>
        Result CreateTrigger(string s, string name, string table, string trigger, string body)
        {
            int i = 0;
            var nodes = ParseList(Tokenize(body), ref i, false);
            while (nodes.Count == 1 && nodes[0].Kind == "BLOCK") nodes = nodes[0].Body;
            if (nodes.Any(n => n.Kind != "SQL")) return NotRun("trigger with control flow");
            var columns = Query("SELECT name FROM pragma_table_info('" + table.Replace("'", "''") + "')").Rows.Select(row => "\"" + row[0] + "\"").ToList();
            // SET options in the trigger body, such as SET NOCOUNT ON, are dropped, because an
            // SQLite trigger body takes only INSERT, UPDATE, DELETE and SELECT.
            var statements = nodes.Select(n => n.Text.Trim()).Where(t => !Regex.IsMatch(t, @"^SET\s+(?!@)", I)).Select(t =>
                Regex.Replace(Rewrite(t), @"\b(FROM|JOIN)\s+(inserted|deleted)\b(?!\s*\.)(?:\s+(?:AS\s+)?(?!(?:ON|WHERE|JOIN|INNER|LEFT|CROSS|GROUP|ORDER|UNION)\b)(\w+))?", m =>
                    m.Groups[1].Value + " (SELECT " + string.Join(", ", columns.Select(c => (m.Groups[2].Value.ToUpperInvariant() == "INSERTED" ? "NEW." : "OLD.") + c + " AS " + c)) + ") AS "
                    + (m.Groups[3].Success ? m.Groups[3].Value : m.Groups[2].Value), I));
            // The SQLite trigger fires once for each affected row, with inserted and deleted each
            // holding that one row. A SQL Server trigger fires once per statement over all its
            // rows, so a body that counts the rows of inserted sees 1 on each firing here.
            return Sqlite(s, "CREATE TRIGGER " + name + " AFTER " + trigger.ToUpperInvariant() + " ON " + table + " FOR EACH ROW BEGIN " + string.Join("; ", statements) + "; END", false);
        }

        /// <summary>SELECT @a = x, @b = y ...: runs the SELECT and keeps its last row in the variables.</summary>
        Result Assign(string s)
        {
            var names = new List<string>();
            string select = Regex.Replace(s, @"(^\s*SELECT\s+|,\s*)@(\w+)\s*=(?!=)", m => { names.Add(m.Groups[2].Value); return m.Groups[1].Value; }, I);
            var r = Sqlite(s, Rewrite(select), true);
            if (r.Error != null || r.Rows == null) return r; // an error, or only compiled
            if (r.Rows.Count > 0)
                for (int k = 0; k < names.Count && k < r.Names.Count; k++) vars[names[k]] = r.Rows.Last()[k];
            return new Result { Count = r.Rows.Count, CurCmd = 0xC1 };
        }

        /// <summary>ALTER TABLE t ADD CONSTRAINT n DEFAULT (v) FOR c: SQLite keeps defaults in the table's CREATE text, so that text is amended.</summary>
        Result SetDefault(string s, string table, string value, string column)
        {
            string create = Convert.ToString(Query("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = '" + table.Replace("'", "''") + "' COLLATE NOCASE").Rows.Select(row => row[0]).FirstOrDefault());
            int open = create.IndexOf('('), close = create.LastIndexOf(')');
            if (open < 0) return new Result { Error = "Cannot find the object \"" + table + "\".", ErrorNumber = 4902 };
            var parts = SplitTopLevel(create.Substring(open + 1, close - open - 1));
            int at = parts.FindIndex(p => CleanName(p.Trim().Split(' ', '\t', '\r', '\n')[0]).Equals(column, StringComparison.OrdinalIgnoreCase));
            if (at < 0) return new Result { Error = "Invalid column name '" + column + "'.", ErrorNumber = 1752 };
            value = value.Trim().StartsWith("(") ? value.Trim() : "(" + value.Trim() + ")";
            // Only the DEFAULT clause is written into the column's text; the constraint's name is
            // not kept. A later DROP CONSTRAINT by that name is answered as not run, and the
            // default stays.
            parts[at] = Regex.Replace(parts[at], @"\s+DEFAULT\s+(\([^)]*\)|\S+)", "", I).TrimEnd() + " DEFAULT " + value;
            string amended = create.Substring(0, open + 1) + string.Join(",", parts) + create.Substring(close);
            long version = Convert.ToInt64(Query("PRAGMA schema_version").Rows[0][0]);
            Exec("PRAGMA writable_schema = ON");
            try { return Sqlite(s, "UPDATE sqlite_master SET sql = '" + amended.Replace("'", "''") + "' WHERE type = 'table' AND name = '" + table.Replace("'", "''") + "' COLLATE NOCASE", false); }
            finally { Exec("PRAGMA schema_version = " + (version + 1)); Exec("PRAGMA writable_schema = OFF"); }
        }

        Result Query(string sql) { return Sqlite(null, sql, true); }

        Result Sqlite(string original, string sql, bool counted)
        {
            if (original != null && sql != original) Log.Write(spid, "  sqlite: " + sql);
            var r = new Result();
            using (var cmd = db.CreateCommand())
            {
                bool compileOnly = original != null && (parseOnly || noExec);
                cmd.CommandText = compileOnly ? "EXPLAIN " + sql : sql;
                foreach (var name in Regex.Matches(sql, @"(?<![@\w])@(\w+)").Cast<Match>().Select(m => m.Groups[1].Value).Distinct())
                {
                    object value;
                    vars.TryGetValue(name, out value);
                    cmd.Parameters.AddWithValue("@" + name, ToSqlite(value));
                }
                if (compileOnly)
                {
                    // SQL Server's parse binds no names: a table or column that an earlier script makes is no error yet.
                    try { cmd.ExecuteNonQuery(); }
                    catch (SqliteException e) { if (!Regex.IsMatch(e.Message, "no such (table|column)|already exists")) throw; }
                    return r;
                }
                using (var reader = cmd.ExecuteReader())
                {
                    if (reader.FieldCount > 0)
                    {
                        r.Names = Enumerable.Range(0, reader.FieldCount).Select(k => ColumnName(reader.GetName(k))).ToList();
                        r.Types = Enumerable.Range(0, reader.FieldCount).Select(k => reader.GetName(k).StartsWith("udf_IsBit(", StringComparison.OrdinalIgnoreCase) ? "bit" : reader.GetDataTypeName(k)).ToList(); // the function returns bit
                        r.Rows = new List<object[]>();
                        while (reader.Read()) r.Rows.Add(Enumerable.Range(0, reader.FieldCount).Select(k => Read(reader, k)).ToArray());
                        if (Regex.IsMatch(sql, @"\bUNION\b", I)) UnifyUnionColumns(r);
                        r.Count = r.Rows.Count;
                        r.CurCmd = 0xC1;
                    }
                    else if (counted)
                    {
                        string verb = Regex.Match(sql, @"^\s*(\w+)").Groups[1].Value.ToUpperInvariant();
                        r.CurCmd = (byte)(verb == "INSERT" ? 0xC3 : verb == "UPDATE" ? 0xC5 : verb == "DELETE" ? 0xC4 : 0);
                        if (r.CurCmd != 0) r.Count = reader.RecordsAffected;
                    }
                }
            }
            return r;
        }

        /// <summary>A UNION column takes the type of its highest-ranked branch, as on SQL Server: text beside numbers is read as a number ('' as 0).</summary>
        static void UnifyUnionColumns(Result r)
        {
            double n;
            for (int k = 0; k < r.Names.Count; k++)
            {
                var values = r.Rows.Select(row => row[k]).Where(v => v != null && !(v is DBNull)).ToList();
                if (!values.Any(v => v is long || v is double) || !values.OfType<string>().All(t => t.Trim().Length == 0 || double.TryParse(t, NumberStyles.Any, Inv, out n))) continue;
                bool real = values.Any(v => v is double) || values.OfType<string>().Any(t => t.Contains("."));
                foreach (var row in r.Rows)
                {
                    var text = row[k] as string;
                    if (text == null) continue;
                    double number = text.Trim().Length == 0 ? 0 : double.Parse(text, NumberStyles.Any, Inv);
                    row[k] = real ? (object)number : (long)number;
                }
            }
        }

        static object Read(SqliteDataReader reader, int k)
        {
            try { return reader.GetValue(k); }
            catch (Exception) { try { return reader.GetString(k); } catch (Exception) { return DBNull.Value; } }
        }

        /// <summary>SQL Server gives no name to an unnamed expression column.</summary>
        static string ColumnName(string name)
        {
            return Regex.IsMatch(name, @"[(@']|^[\d.-]") ? "" : name;
        }

        // ---- rewrites ----

        static readonly string[][] Rules =
        {
            new[] { @"(\[?\w+\]?\.)?\[dbo\]\.|(\b\w+\.)?\bdbo\.|\b\w+\.\.(?=[\w\[])", "" },
            new[] { @"\b(micros|custom)\.(?=\w)", "" }, // the owners in the MICROS 3700 (Sybase) database: its POS tables and the program's, here in one file
            new[] { @"\bKEY\s+JOIN\b", "NATURAL JOIN" }, // Sybase's join on the foreign key: the catalog views share only table_id
            new[] { @"(?<![\w.\]])\[?\w+\]?\.\[?\w+\]?\.(?=\[?\w)", "" }, // database.schema.table: the table
            new[] { @"\bWITH\s*\(\s*(NOLOCK|ROWLOCK|UPDLOCK|READPAST|HOLDLOCK|READUNCOMMITTED|TABLOCKX?|XLOCK|PAGLOCK)(\s*,\s*\w+)*\s*\)|\(\s*NOLOCK\s*\)", "" },
            new[] { @"\bISNULL\s*\(", "IFNULL(" },
            new[] { @"\bGETDATE\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f','now','localtime')" },
            new[] { @"\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "last_insert_rowid()" },
            new[] { @"@@ROWCOUNT\b", "changes()" },
            new[] { @"@@MICROSOFTVERSION\b", "184552376" }, // 11.0.3000, the version the login answers
            new[] { @"\bCONVERT\s*\(\s*(\w+(?:\s*\(\s*\w+(?:\s*,\s*\d+)?\s*\))?)\s*,", "CONVERT('$1'," },
            new[] { @"\b(DATEADD|DATEPART|DATENAME)\s*\(\s*(\w+)\s*,", "$1('$2'," },
            new[] { @"\s*\+\s*(?=CONVERT\('n?(?:var)?char|DATENAME\s*\()", " || " }, // + before a text joins strings
            new[] { @"\bLEFT\s*\(((?:[^(),]|\((?<d>)|\)(?<-d>)|(?(d),|(?!)))*)(?(d)(?!)),\s*([^(),]+?)\s*\)", "substr($1, 1, $2)" }, // LEFT(text, n)
            new[] { @"\bRIGHT\s*\(((?:[^(),]|\((?<d>)|\)(?<-d>)|(?(d),|(?!)))*)(?(d)(?!)),\s*([^(),]+?)\s*\)", "substr($1, -($2), $2)" }, // RIGHT(text, n)
            new[] { @"\bsys\.(\w+)", "sys_$1" },
            new[] { @"\bINFORMATION_SCHEMA\.(\w+)", "INFORMATION_SCHEMA_$1" },
            new[] { @"^\s*DELETE\s+(?!FROM\b)", "DELETE FROM " },
            new[] { @"^\s*INSERT\s+(?!INTO\b)", "INSERT INTO " },
            new[] { @"^(\s*INSERT\s+INTO\s+[\w\[\].]+\s*\([^()]*\))\s*\(\s*(SELECT\b.*)\)\s*$", "$1 $2" }, // INSERT INTO t (cols) (SELECT ...)
            new[] { @"^\s*DROP\s+INDEX\s+(\S+)\s+ON\s+\S+", "DROP INDEX $1" },
            new[] { @"^\s*DROP\s+INDEX\s+\[?\w+\]?\.(\S+)", "DROP INDEX $1" },
        };

        /// <summary>
        /// Text columns get NOCASE, which folds only the ASCII letters A to Z, so 'É' and 'é' still
        /// differ here while SQL Server's default case-insensitive collation treats them as equal.
        /// Lengths such as varchar(10) stay in the text but SQLite does not enforce them: a longer
        /// value is stored whole, where SQL Server raises a truncation error.
        /// </summary>
        static readonly string[][] DdlRules =
        {
            new[] { @"\bCOLLATE\s+\w+", "" },
            new[] { @"\bDEFAULT\s+AUTOINCREMENT\b", "" }, // Sybase: an integer PRIMARY KEY column is SQLite's rowid, numbered the same way
            new[] { @",\s*\)\s*$", ")" }, // Sybase allows a comma before the closing parenthesis
            new[] { @"\bMONEY18\b", "money" }, // the money domain of the MICROS database
            new[] { @"\b(TEXTIMAGE_)?ON\s+\[PRIMARY\]", "" },
            new[] { @"\b(NON)?CLUSTERED\b", "" },
            new[] { @"\bWITH\s*\([^()]*=[^()]*\)", "" },
            new[] { @"\bWITH\s+(NOCHECK|CHECK|VALUES)\b", "" },
            new[] { @"\bINCLUDE\s*\([^)]*\)", "" },
            new[] { @"\bNOT\s+FOR\s+REPLICATION\b", "" },
            new[] { @"\(\s*max\s*\)", "" },
            new[] { @"\[(bigint|int|smallint|tinyint|bit|float|real|money|smallmoney|decimal|numeric|datetime2?|smalldatetime|date|time|n?varchar|n?char|n?text|xml|uniqueidentifier|varbinary|binary|image|sysname)\]", "$1" },
            new[] { @"\b(n?varchar|n?char|n?text|sysname|uniqueidentifier)\b(\s*\(\s*\d+\s*\))?", "$1$2 COLLATE NOCASE" }, // SQL Server's default collation ignores case, and a uniqueidentifier compares regardless of case
            new[] { @"([^,\s(])(\s+CONSTRAINT\s+\S+\s+PRIMARY\s+KEY\s*\()", "$1,$2" },
        };

        string Rewrite(string s)
        {
            // OBJECT_ID answers the object's bare name, as text, where SQL Server answers an
            // integer. A second argument giving the object type is ignored, so OBJECT_ID('x', 'U')
            // also finds a view or procedure named x. A test such as OBJECT_ID('x') IS NOT NULL
            // still behaves as it does on SQL Server.
            s = Regex.Replace(s, @"\bOBJECT_ID\s*\(\s*N?'([^']*)'(?:\s*,\s*N?'[^']*')?\s*\)", m => "(SELECT id FROM sysobjects WHERE name = '" + CleanName(m.Groups[1].Value) + "')", I);
            s = Regex.Replace(s, @"\bOBJECTPROPERTY\s*\(\s*([\w.]+)\s*,\s*N?'(\w+)'\s*\)", m =>
            {
                string property = m.Groups[2].Value.ToLowerInvariant();
                // Any other property, IsTrigger among them, reads as 0 here, whatever the object
                // is.
                return property == "isprocedure" ? "(" + m.Groups[1].Value + " IN (SELECT name FROM main.sysprocedures))"
                     : property == "isusertable" || property == "istable" || property == "isview" ? "(" + m.Groups[1].Value + " IN (SELECT name FROM main.sqlite_master WHERE type = '" + (property == "isview" ? "view" : "table") + "'))"
                     : "0";
            }, I);
            var literals = new List<string>();
            s = Regex.Replace(s, @"(?:(?<!\w)N)?'((?:[^']|'')*)'|--[^\n]*|/\*[\s\S]*?\*/", m =>
            {
                if (m.Value[0] == '-' || m.Value[0] == '/') return " "; // a comment
                literals.Add(m.Groups[1].Value);
                return "\u0001" + (literals.Count - 1) + "\u0002";
            });
            // + beside a string literal joins strings, as || does in SQLite.
            s = Regex.Replace(s, @"(?<=\u0002)\s*\+\s*|\s*\+\s*(?=\u0001)", " || ");
            if (Regex.IsMatch(s, @"^\s*(CREATE|ALTER)\s+(TABLE|UNIQUE|INDEX|CLUSTERED|NONCLUSTERED)\b", I))
            {
                foreach (var rule in DdlRules) s = Regex.Replace(s, rule[0], rule[1], I);
                bool otherKey = Regex.IsMatch(s, @"PRIMARY\s+KEY", I);
                // The seed and step of IDENTITY(seed, step) are dropped, so numbering starts at 1
                // and steps by 1: IDENTITY(100, 10) gives 1, 2, 3, where SQL Server gives 100,
                // 110, 120. When the table also declares a PRIMARY KEY, the column becomes plain
                // INTEGER and is numbered only when that key is on this column alone.
                s = Regex.Replace(s, @"\b(big|small|tiny)?int\s+IDENTITY\s*(\(\s*\d+\s*,\s*\d+\s*\))?", otherKey ? "INTEGER" : "INTEGER PRIMARY KEY AUTOINCREMENT", I);
            }
            // A column compared with a datetime parameter is read as a date, as SQL Server converts the lower-ranked side ('2024-03-15 08:00:00', '15-Mar-2024 08:00:00').
            foreach (var date in vars.Where(v => v.Value is DateTime).Select(v => v.Key))
                s = Regex.Replace(s, @"(?<=\b(?:WHERE|AND|OR|ON|WHEN|HAVING)[\s(]+)([\w.\[\]]+)(\s*(?:=|<>|!=|<=|>=|<|>)\s*@" + date + @"\b)", "CONVERT(DATETIME, $1)$2", I);
            // So is one compared with a string, when a table of the statement declares it a date (BusinessDay = '2026-12-14').
            s = Regex.Replace(s, @"(?<=\b(?:WHERE|AND|OR|ON|WHEN|HAVING)[\s(]+)([\w.\[\]]+)(\s*(?:=|<>|!=|<=|>=|<|>)\s*\u0001(\d+)\u0002)", m => ToDate(literals[int.Parse(m.Groups[3].Value)]) != null && DateColumn(m.Groups[1].Value, s) ? "CONVERT(DATETIME, " + m.Groups[1].Value + ")" + m.Groups[2].Value : m.Value, I);
            // @@ROWCOUNT becomes changes(), which counts only the rows changed by the last INSERT,
            // UPDATE or DELETE, so after a SELECT it does not give the rows selected. Both
            // SCOPE_IDENTITY() and @@IDENTITY read the rowid of the connection's last insert into
            // any table. A + between two text columns that no rule turns into || stays SQLite's
            // numeric addition, so '12' + '3' gives 15, not '123'.
            foreach (var rule in Rules) s = Regex.Replace(s, rule[0], rule[1], I);
            s = SelectAliases(UpdateFrom(Top(s)));
            // A string compared with CONVERT(datetime, ...) is read as a date, as SQL Server does.
            var dates = new HashSet<string>(Regex.Matches(s, @"CONVERT\('(?:small)?date(?:time2?)?'\s*,[^()]*(?:\([^()]*\)[^()]*)*\)\s*(?:=|<>|!=|<=|>=|<|>)\s*\u0001(\d+)\u0002", I).Cast<Match>().Select(m => m.Groups[1].Value));
            // So is a date in another order than year first (30/Nov/2026) that a column is ranged against: as text it would not order as a date.
            var ranged = new HashSet<string>(Regex.Matches(s, @"[\w\]]\s*(?:<=|>=|<|>)\s*\u0001(\d+)\u0002|\u0001(\d+)\u0002\s*(?:<=|>=|<|>)\s*[\w\[]").Cast<Match>().Select(m => m.Groups[1].Value + m.Groups[2].Value));
            return Regex.Replace(s, "\u0001(\\d+)\u0002", m =>
            {
                string text = literals[int.Parse(m.Groups[1].Value)];
                bool ranges = ranged.Contains(m.Groups[1].Value) && Regex.IsMatch(text, @"^\D.*\d{4}|^\d{1,2}\D.*\d{4}");
                DateTime? date = dates.Contains(m.Groups[1].Value) || ranges ? ToDate(text.Replace("''", "'")) : null;
                return "'" + (date != null ? FormatDate(date.Value) : text) + "'";
            });
        }

        /// <summary>Whether a table named in the statement declares the column with a date type.</summary>
        bool DateColumn(string column, string statement)
        {
            return Query("SELECT m.name FROM main.sqlite_master m JOIN pragma_table_info(m.name) c WHERE m.type = 'table' AND c.name = '" + CleanName(column).Replace("'", "''")
                         + "' COLLATE NOCASE AND c.type LIKE '%date%'").Rows.Any(t => Regex.IsMatch(statement, @"\b" + Regex.Escape((string)t[0]) + @"\b", I));
        }

        /// <summary>UPDATE t SET t.c = .. FROM t [a] JOIN u ON x .. [WHERE w]: SQLite names the target once, its SET columns bare,
        /// and binds no target column in a join's ON, so the inner joins become a list whose conditions join the WHERE.</summary>
        static string UpdateFrom(string s)
        {
            var m = Regex.Match(s, @"^(\s*UPDATE\s+\w+\s+SET\s+)(.*?)(\s+(?:FROM|WHERE)\s.*)?$", I);
            if (!m.Success) return s;
            s = m.Groups[1].Value + Regex.Replace(m.Groups[2].Value, @"(^|,)\s*\w+\.(\w+)\s*=", "$1 $2 =") + m.Groups[3].Value;
            m = Regex.Match(s, @"^(\s*UPDATE\s+)(\w+)(\s+SET\s(?:(?!\bWHERE\b).)*?\sFROM\s+)(\w+)(?:\s+(?:AS\s+)?(?!INNER\b|JOIN\b)(\w+))?((?:\s+(?:INNER\s+)?JOIN\s.+?)+?)(?:\s+WHERE\s+(.*))?$", I);
            if (!m.Success || Regex.IsMatch(m.Groups[6].Value, @"\b(LEFT|RIGHT|FULL|CROSS|OUTER)\b", I) || m.Groups[3].Value.Count(c => c == '(') != m.Groups[3].Value.Count(c => c == ')') // a FROM of a subquery
                || !m.Groups[2].Value.Equals(m.Groups[4].Value, StringComparison.OrdinalIgnoreCase) && !m.Groups[2].Value.Equals(m.Groups[5].Value, StringComparison.OrdinalIgnoreCase)) return s;
            var joins = Regex.Matches(m.Groups[6].Value, @"\s+(?:INNER\s+)?JOIN\s+(.+?)\s+ON\s+(.+?)(?=\s+(?:INNER\s+)?JOIN\s|$)", I).Cast<Match>().ToList();
            var where = joins.Select(j => "(" + j.Groups[2].Value + ")").Concat(m.Groups[7].Success ? new[] { "(" + m.Groups[7].Value + ")" } : new string[0]);
            return m.Groups[1].Value + m.Groups[4].Value + (m.Groups[5].Success ? " AS " + m.Groups[5].Value : "") + m.Groups[3].Value
                 + string.Join(", ", joins.Select(j => j.Groups[1].Value)) + " WHERE " + string.Join(" AND ", where);
        }

        /// <summary>SELECT name = expression, ...: each such item of a select list becomes expression AS name.</summary>
        static string SelectAliases(string s)
        {
            Match m;
            for (int at = 0; (m = SelectList.Match(s, at)).Success; ) // a subquery inside a select list is passed over with it
            {
                int depth = 0, end = m.Index + m.Length;
                for (; end < s.Length; end++)
                    if (s[end] == '(') depth++;
                    else if (s[end] == ')' && depth-- == 0) break;
                    else if (depth == 0 && !char.IsLetterOrDigit(s[end - 1]) && FromOrEnd.Match(s, end).Success) break;
                string list = string.Join(",", SplitTopLevel(s.Substring(m.Index + m.Length, end - m.Index - m.Length)).Select(item => Regex.Replace(item, @"^(\s*)(\w+)\s*=(?!=)\s*(.*?)(\s*)$", "$1$3 AS $2$4", RegexOptions.Singleline)));
                s = s.Substring(0, m.Index + m.Length) + list + s.Substring(end);
                at = m.Index + m.Length + list.Length;
            }
            return s;
        }

        static readonly Regex SelectList = new Regex(@"\bSELECT\s+(?:DISTINCT\s+)?", I), FromOrEnd = new Regex(@"\G(FROM\b|;)", I);

        /// <summary>TOP n becomes LIMIT n at the end of the same (sub)query.</summary>
        static string Top(string s)
        {
            Match m;
            while ((m = Regex.Match(s, @"\bTOP\s*(?:\(\s*(\d+|@\w+)\s*\)|(\d+))(?!\s*PERCENT)", I)).Success)
            {
                int depth = 0, end = s.Length;
                for (int k = m.Index + m.Length; k < s.Length && end == s.Length; k++)
                    if (s[k] == '(') depth++;
                    else if (s[k] == ')' && depth-- == 0) end = k;
                string n = m.Groups[1].Success ? m.Groups[1].Value : m.Groups[2].Value;
                s = s.Substring(0, m.Index) + s.Substring(m.Index + m.Length, end - m.Index - m.Length).TrimEnd() + " LIMIT " + n + s.Substring(end);
            }
            return s;
        }

        static string CleanName(string name) { return name.Replace("[", "").Replace("]", "").Split('.').Last().Trim(); }

        /// <summary>Splits at the commas outside parentheses and quotes.</summary>
        static List<string> SplitTopLevel(string s)
        {
            var parts = new List<string>();
            int depth = 0, start = 0;
            bool quoted = false;
            for (int k = 0; k < s.Length; k++)
            {
                char c = s[k];
                if (c == '\'') quoted = !quoted;
                else if (!quoted && c == '(') depth++;
                else if (!quoted && c == ')') depth--;
                else if (!quoted && depth == 0 && c == ',') { parts.Add(s.Substring(start, k - start)); start = k + 1; }
            }
            if (s.Substring(start).Trim().Length > 0) parts.Add(s.Substring(start));
            return parts;
        }

        // ---- answers ----

        static Result Done() { return new Result(); }

        Result NotRun(string what)
        {
            var r = new Result { Count = 0 };
            Log.Write(spid, "  -> not run on SQLite (" + what + "): count 0");
            return r;
        }

        static Result Fail(Exception e)
        {
            string message = e.Message.Split('\n').Last().Trim();
            // Every UNIQUE failure gets 2627, SQL Server's number for a PRIMARY KEY or UNIQUE
            // constraint, so a duplicate in a unique index, 2601 on SQL Server, also reads as
            // 2627. Other failures, a busy database among them, become 50000.
            int number = message.Contains("UNIQUE constraint") ? 2627 : message.Contains("FOREIGN KEY") || message.Contains("CHECK constraint") ? 547
                       : message.Contains("NOT NULL constraint") ? 515 : message.Contains("no such table") ? 208 : message.Contains("no such column") ? 207
                       : message.Contains("syntax error") ? 102 : 50000;
            return new Result { Error = message, ErrorNumber = number };
        }

        static string Describe(Result r)
        {
            if (r.Error != null) return "error " + r.ErrorNumber + ": " + r.Error;
            if (r.Names == null) return r.Count < 0 ? "done" : r.Count + " row(s) affected";
            return r.Rows.Count + " row(s) [" + string.Join(", ", r.Names) + "]" + string.Concat(r.Rows.Select(row => "\n      | " + string.Join(" | ", row.Select(Show))));
        }

        public static string Show(object v)
        {
            if (v == null || v is DBNull) return "NULL";
            string text = v is string ? "'" + v + "'" : ToText(v);
            return text.Length > 300 ? text.Substring(0, 300) + "..." : text;
        }

        // ---- values ----

        static object ToSqlite(object v)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            if (v is bool) return (bool)v ? 1L : 0L;
            if (v is DateTime) return FormatDate((DateTime)v);
            if (v is decimal || v is float) return Convert.ToDouble(v);
            if (v is Guid) return v.ToString().ToUpperInvariant();
            if (v is byte || v is short || v is int) return Convert.ToInt64(v);
            return v;
        }

        public static string ToText(object v)
        {
            if (v is DateTime) return FormatDate((DateTime)v);
            if (v is double) return ((double)v).ToString("R", Inv);
            if (v is Guid) return v.ToString().ToUpperInvariant();
            if (v is byte[]) return "0x" + BitConverter.ToString((byte[])v).Replace("-", "");
            return Convert.ToString(v, Inv);
        }

        static string FormatDate(DateTime d) { return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv); }

        public static bool LooksLikeDate(string s) { return Regex.IsMatch(s, @"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$"); }

        static readonly string[] DateFormats =
        {
            "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd",
            "yyyyMMdd", "yyyyMMdd HH:mm", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.FFF", "dd-MMM-yyyy HH:mm:ss", "dd-MMM-yyyy HH:mm", "dd-MMM-yyyy",
            "dd MMM yyyy HH:mm:ss", "dd MMM yyyy", "MMM d yyyy h:mmtt",
        };

        public static DateTime? ToDate(object v)
        {
            if (v is DateTime) return (DateTime)v;
            DateTime d;
            string s = Convert.ToString(v, Inv).Trim();
            if (DateTime.TryParseExact(s, DateFormats, Inv, DateTimeStyles.AllowWhiteSpaces, out d) || DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
            return null;
        }

        static readonly Dictionary<long, string> Styles = new Dictionary<long, string>
        {
            { 101, "MM/dd/yyyy" }, { 102, "yyyy.MM.dd" }, { 103, "dd/MM/yyyy" }, { 106, "dd MMM yyyy" }, { 108, "HH:mm:ss" }, { 112, "yyyyMMdd" }, { 113, "dd MMM yyyy HH:mm:ss:fff" }, { 120, "yyyy-MM-dd HH:mm:ss" }, { 121, "yyyy-MM-dd HH:mm:ss.fff" },
        };

        /// <summary>CONVERT(type, value [, style]) of the statements, the type given as a string.</summary>
        public static object ConvertValue(string type, object v, object style)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            var size = Regex.Match(type, @"\(\s*(\d+)");
            string t = Regex.Match(type, @"^\s*(\w+)").Groups[1].Value.ToLowerInvariant();
            double number;
            switch (t)
            {
                // A value that reads as no date gives NULL, where SQL Server raises a conversion
                // error. The result is text in the form yyyy-MM-dd HH:mm:ss.fff rather than a
                // datetime value, and a date keeps the time 00:00:00.000.
                case "datetime": case "smalldatetime": case "datetime2": case "date":
                    var d = ToDate(v);
                    return d == null ? (object)DBNull.Value : FormatDate(t == "date" ? d.Value.Date : d.Value);
                // Text with a fraction is truncated, so CONVERT(int, '1.5') gives 1, and text that
                // is no number gives NULL. SQL Server raises a conversion error (245) for both.
                case "int": case "bigint": case "smallint": case "tinyint": case "bit":
                    if (!double.TryParse(Convert.ToString(v, Inv), NumberStyles.Any, Inv, out number)) return DBNull.Value;
                    return t == "bit" ? (number != 0 ? 1L : 0L) : (long)Math.Truncate(number);
                // These types become double, so exact decimal sums can drift: 0.1 + 0.2 gives
                // 0.30000000000000004, not 0.3.
                case "float": case "real": case "money": case "smallmoney": case "decimal": case "numeric":
                    return double.TryParse(Convert.ToString(v, Inv), NumberStyles.Any, Inv, out number) ? (object)number : DBNull.Value;
                case "varchar": case "nvarchar": case "char": case "nchar": case "text": case "ntext": case "uniqueidentifier":
                    string format;
                    var date = style == null || style is DBNull ? null : ToDate(v);
                    string text = date != null && Styles.TryGetValue(Convert.ToInt64(style), out format) ? date.Value.ToString(format, Inv) : ToText(v);
                    if (t == "uniqueidentifier") text = text.ToUpperInvariant();
                    // Without a length, as in CONVERT(varchar, x), the text is not cut, whereas
                    // SQL Server cuts it to 30 characters. A date style not listed in Styles gives
                    // the value's plain text.
                    return size.Success && text.Length > int.Parse(size.Groups[1].Value) ? text.Substring(0, int.Parse(size.Groups[1].Value)) : text;
                default: return v;
            }
        }
    }

    [SqliteFunction(Name = "CONVERT", Arguments = -1, FuncType = FunctionType.Scalar)]
    class ConvertFunction : SqliteFunction
    {
        public override object Invoke(object[] args) { return SqlRunner.ConvertValue(Convert.ToString(args[0]), args[1], args.Length > 2 ? args[2] : null); }
    }

    [SqliteFunction(Name = "DATEADD", Arguments = 3, FuncType = FunctionType.Scalar)]
    class DateAddFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            var d = SqlRunner.ToDate(args[2]);
            if (d == null || args[1] == null || args[1] is DBNull) return DBNull.Value;
            double n = Convert.ToDouble(args[1], CultureInfo.InvariantCulture);
            // Parts not listed, such as quarter, dayofyear or weekday, fall to the default and add
            // days. DATEADD(quarter, 1, d) adds one day here and three months on SQL Server, and
            // the result is text, not a datetime.
            switch (Convert.ToString(args[0]).ToLowerInvariant())
            {
                case "year": case "yy": case "yyyy": d = d.Value.AddYears((int)n); break;
                case "month": case "mm": case "m": d = d.Value.AddMonths((int)n); break;
                case "week": case "wk": case "ww": d = d.Value.AddDays(7 * n); break;
                case "hour": case "hh": d = d.Value.AddHours(n); break;
                case "minute": case "mi": case "n": d = d.Value.AddMinutes(n); break;
                case "second": case "ss": case "s": d = d.Value.AddSeconds(n); break;
                case "millisecond": case "ms": d = d.Value.AddMilliseconds(n); break;
                default: d = d.Value.AddDays(n); break;
            }
            return d.Value.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
        }
    }

    /// <summary>DATEPART(part, date): the part as a number, of a date or of text that reads as one (the nvarchar PollDate).</summary>
    [SqliteFunction(Name = "DATEPART", Arguments = 2, FuncType = FunctionType.Scalar)]
    class DatePartFunction : SqliteFunction
    {
        public override object Invoke(object[] args) { return Part(Convert.ToString(args[0]), SqlRunner.ToDate(args[1])); }

        public static object Part(string part, DateTime? d)
        {
            if (d == null) return DBNull.Value;
            // Quarter, week, weekday and dayofyear are not listed and give NULL, where SQL Server
            // answers each of them.
            switch (part.ToLowerInvariant())
            {
                case "year": case "yy": case "yyyy": return (long)d.Value.Year;
                case "month": case "mm": case "m": return (long)d.Value.Month;
                case "hour": case "hh": return (long)d.Value.Hour;
                case "minute": case "mi": case "n": return (long)d.Value.Minute;
                case "second": case "ss": case "s": return (long)d.Value.Second;
                case "day": case "dd": case "d": return (long)d.Value.Day;
                case "millisecond": case "ms": return (long)d.Value.Millisecond;
                default: return DBNull.Value;
            }
        }
    }

    /// <summary>DATENAME(part, date): the month's English name, other parts as the text of their number.</summary>
    [SqliteFunction(Name = "DATENAME", Arguments = 2, FuncType = FunctionType.Scalar)]
    class DateNameFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            var d = SqlRunner.ToDate(args[1]);
            string part = Convert.ToString(args[0]).ToLowerInvariant();
            if (d == null) return DBNull.Value;
            if ((part == "month" || part == "mm" || part == "m")) return d.Value.ToString("MMMM", CultureInfo.InvariantCulture);
            // A part that Part leaves as DBNull, weekday among them, becomes an empty string
            // through Convert.ToString. SQL Server gives the weekday's name instead, and it names
            // months in the session's language rather than always in English.
            return Convert.ToString(DatePartFunction.Part(part, d), CultureInfo.InvariantCulture);
        }
    }

    /// <summary>dbo.udf_IsBit(value, n) of the Obrerix POS database (030 reads check status flags with it): 1 when bit n of value is set.</summary>
    [SqliteFunction(Name = "udf_IsBit", Arguments = 2, FuncType = FunctionType.Scalar)]
    class IsBitFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            if (args[0] == null || args[0] is DBNull || args[1] == null || args[1] is DBNull) return DBNull.Value;
            return (Convert.ToInt64(args[0]) >> Convert.ToInt32(args[1])) & 1;
        }
    }

    /// <summary>NEWID(): a new uniqueidentifier, in the upper-case text a Guid parameter is stored as.</summary>
    [SqliteFunction(Name = "NEWID", Arguments = 0, FuncType = FunctionType.Scalar)]
    class NewIdFunction : SqliteFunction
    {
        public override object Invoke(object[] args) { return SqlRunner.ToText(Guid.NewGuid()); }
    }

    /// <summary>Sybase's IFNULL(value, whenNull, otherwise) of three arguments (the two-argument IFNULL is SQLite's own).</summary>
    [SqliteFunction(Name = "IFNULL", Arguments = 3, FuncType = FunctionType.Scalar)]
    class IfNullFunction : SqliteFunction
    {
        public override object Invoke(object[] args) { return args[0] == null || args[0] is DBNull ? args[1] : args[2]; }
    }

    /// <summary>POWER keeps the type of its first argument, as in T-SQL: POWER(2, 24) is an integer.</summary>
    [SqliteFunction(Name = "POWER", Arguments = 2, FuncType = FunctionType.Scalar)]
    class PowerFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            if (args[0] == null || args[0] is DBNull || args[1] == null || args[1] is DBNull) return DBNull.Value;
            double result = Math.Pow(Convert.ToDouble(args[0]), Convert.ToDouble(args[1]));
            return args[0] is long ? (object)(long)result : result;
        }
    }
}
