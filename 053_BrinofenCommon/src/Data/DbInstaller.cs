/*
 * Ensures the version table exists outside any transaction, reads the recorded version text and
 * returns early on an exact match. Otherwise it runs every batch of every script and saves the new
 * version inside one transaction. A failure leaves that transaction uncommitted, and disposing it
 * rolls the work back. The old version then stays recorded, so the next call tries all scripts
 * again. On the early return the log list stays empty.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;

namespace Brinofen.Common.Data
{
    /// <summary>
    /// Installs the SQL scripts that an assembly holds as embedded resources (names ending in .sql,
    /// run in name order, each split into batches at lines that hold only GO). The table
    /// tbDbInstallerVersion records the assembly version last installed, so the scripts run once
    /// per version; they run again, all of them, when the assembly's version changes, so each script
    /// must be safe to run on a database that already holds its objects.
    /// </summary>
    public static class DbInstaller
    {
        /// <summary>
        /// The OBJECT_ID guard makes this a no-op once the table exists, so it can run on every
        /// call, before any transaction begins.
        /// </summary>
        private const string CreateVersionTable =
            "IF OBJECT_ID(N'dbo.tbDbInstallerVersion', N'U') IS NULL " +
            "CREATE TABLE dbo.tbDbInstallerVersion (AssemblyName nvarchar(256) NOT NULL PRIMARY KEY, Version nvarchar(50) NOT NULL, InstalledOn datetime NOT NULL)";
        private const string SelectVersion = "SELECT Version FROM dbo.tbDbInstallerVersion WHERE AssemblyName = @AssemblyName";
        /// <summary>
        /// Updates first and inserts only when no row matched, keeping one row per assembly name: a
        /// first install inserts, and a later upgrade overwrites Version and InstalledOn.
        /// </summary>
        private const string SaveVersion =
            "UPDATE dbo.tbDbInstallerVersion SET Version = @Version, InstalledOn = GETDATE() WHERE AssemblyName = @AssemblyName; " +
            "IF @@ROWCOUNT = 0 INSERT INTO dbo.tbDbInstallerVersion (AssemblyName, Version, InstalledOn) VALUES (@AssemblyName, @Version, GETDATE())";

        /// <summary>
        /// Multiline makes ^ and $ match at each line, so only a line holding GO alone, in any case
        /// and with optional spaces, splits the text; a line such as GO 5 stays inside its batch.
        /// </summary>
        private static readonly Regex BatchSeparator = new Regex(@"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase);

        public static void VersionCheckInstall(Assembly assembly, string connectionString, out string result, out List<string> logMessages)
        {
            logMessages = new List<string>();
            var name = assembly.GetName();
            var version = name.Version.ToString();

            using (var connection = DataHelper.CreateSqlConnection(connectionString))
            {
                connection.Open();
                Execute(connection, null, CreateVersionTable);

                var command = DataHelper.CreateCommand(SelectVersion, connection, CommandType.Text, null);
                command.Parameters.Add(DataHelper.CreateParameter("@AssemblyName", name.Name));
                if (version == command.ExecuteScalar() as string)
                {
                    result = string.Format("{0} schema version {1} is already installed.", name.Name, version);
                    return;
                }

                using (var transaction = connection.BeginTransaction())
                {
                    // Sorted by ordinal order over full resource names, namespace prefix included,
                    // so names such as 001_Tables.sql run before 002_Views.sql.
                    var scripts = assembly.GetManifestResourceNames()
                        .Where(x => x.EndsWith(".sql", StringComparison.OrdinalIgnoreCase))
                        .OrderBy(x => x, StringComparer.Ordinal);
                    foreach (var script in scripts)
                    {
                        using (var reader = new StreamReader(assembly.GetManifestResourceStream(script)))
                        {
                            // Blank pieces, such as the text after a final GO, are skipped rather
                            // than sent as empty commands.
                            foreach (var batch in BatchSeparator.Split(reader.ReadToEnd()).Where(x => x.Trim().Length > 0))
                            {
                                Execute(connection, transaction, batch);
                            }
                        }
                        logMessages.Add(string.Format("Installed schema script {0}.", script));
                    }

                    // Saved on the same transaction, so the version is recorded only together with
                    // the scripts' work.
                    command = DataHelper.CreateCommand(SaveVersion, connection, CommandType.Text, transaction);
                    command.Parameters.Add(DataHelper.CreateParameter("@AssemblyName", name.Name));
                    command.Parameters.Add(DataHelper.CreateParameter("@Version", version));
                    command.ExecuteNonQuery();
                    transaction.Commit();
                }
            }

            result = string.Format("{0} schema version {1} installed.", name.Name, version);
            logMessages.Add(result);
        }

        private static void Execute(SqlConnection connection, SqlTransaction transaction, string sql)
        {
            DataHelper.CreateCommand(sql, connection, CommandType.Text, transaction).ExecuteNonQuery();
        }
    }
}
