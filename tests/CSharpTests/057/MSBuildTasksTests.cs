/*
 * Exercises the build tasks against real files in a fresh temporary folder per test instance. Each
 * test writes its input with Write, runs a task with TestBuildEngine as its host, and then checks
 * the file on disk along with the errors and warnings the engine collected. Item builds the task
 * items that carry a single metadata value: the spec names the key or XPath to change, and the
 * metadata holds the new value. Beyond the tasks, the tests check that the SQL batch parser cuts
 * only at go lines, and that the API runner builds a project and returns its log.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Brinofen.MSBuild;
using Brinofen.MSBuild.Config;
using Brinofen.MSBuild.Data;
using Brinofen.MSBuild.SqlServerTarget;
using Microsoft.Build.Framework;
using Microsoft.Build.Utilities;
using Xunit;

namespace LiveLink.Tests.MSBuild
{
    /// <summary>The MSBuild host as a task sees it: collects what the task logs.</summary>
    sealed class TestBuildEngine : IBuildEngine
    {
        /// <summary>
        /// Only error and warning messages are kept, because the tests assert on their counts and
        /// text; message and custom events are dropped.
        /// </summary>
        public readonly List<string> Errors = new List<string>();
        public readonly List<string> Warnings = new List<string>();
        public void LogErrorEvent(BuildErrorEventArgs e) { Errors.Add(e.Message); }
        public void LogWarningEvent(BuildWarningEventArgs e) { Warnings.Add(e.Message); }
        public void LogMessageEvent(BuildMessageEventArgs e) { }
        public void LogCustomEvent(CustomBuildEventArgs e) { }
        /// <summary>
        /// This host never runs nested project builds and always reports them as failed.
        /// </summary>
        public bool BuildProjectFile(string projectFileName, string[] targetNames, IDictionary globalProperties, IDictionary targetOutputs) { return false; }
        public bool ContinueOnError { get { return false; } }
        public int LineNumberOfTaskNode { get { return 0; } }
        public int ColumnNumberOfTaskNode { get { return 0; } }
        /// <summary>
        /// A fixed project name gives logged events a file to point at, while line and column stay
        /// zero.
        /// </summary>
        public string ProjectFileOfTaskNode { get { return "test.proj"; } }
    }

    public class MSBuildTasksTests : IDisposable
    {
        /// <summary>
        /// Each test instance gets its own folder, named from a new GUID, so parallel tests do not
        /// share files; Dispose deletes it recursively.
        /// </summary>
        readonly string _dir = Path.Combine(Path.GetTempPath(), "msbuild057_" + Guid.NewGuid().ToString("N"));
        readonly TestBuildEngine _engine = new TestBuildEngine();

        public MSBuildTasksTests() { Directory.CreateDirectory(_dir); }

        public void Dispose() { Directory.Delete(_dir, true); }

        /// <summary>
        /// Every test here passes NewValue as the metadata name, with the item spec naming an
        /// appSettings key or an XPath.
        /// </summary>
        static ITaskItem Item(string spec, string name, string value)
        {
            return new TaskItem(spec, new Dictionary<string, string> { { name, value } });
        }

        /// <summary>
        /// Creates any subfolder included in name before writing, and returns the full path that
        /// the task is then pointed at.
        /// </summary>
        string Write(string name, string text)
        {
            string path = Path.Combine(_dir, name);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, text);
            return path;
        }

        [Fact]
        public void AppSettings_SetsTheMatchingKeysOnlyAndKeepsABackup()
        {
            // Url and Built exist in the section but Missing does not; the asserts expect the
            // first two rewritten and no entry created for Missing.
            const string config = "<configuration><appSettings><add key=\"Url\" value=\"old\" /><add key=\"Built\" value=\"\" /></appSettings></configuration>";
            string path = Write("app.config", config);
            var task = new AppSettings { BuildEngine = _engine, ConfigPath = path, Changes = new[] {
                Item("Url", "NewValue", "http://127.0.0.1/"), Item("Built", "NewValue", "on @DateTime,d"), Item("Missing", "NewValue", "x") } };

            Assert.True(task.Execute());

            string patched = File.ReadAllText(path);
            Assert.Contains("key=\"Url\" value=\"http://127.0.0.1/\"", patched);
            // The Built change uses the @DateTime,d form, which the test expects expanded to the
            // current date in short format d under the current culture.
            Assert.Contains("key=\"Built\" value=\"on " + DateTime.Now.ToString("d") + "\"", patched);
            Assert.DoesNotContain("Missing", patched);
            // The backup beside the config must hold the text exactly as it was before the task
            // ran.
            Assert.Equal(config, File.ReadAllText(path + ".AppSettingsTaskBackup"));
        }

        [Fact]
        public void AppSettings_PassesOverCommentsAndClearInTheSection()
        {
            // A comment and a clear element come before the add element, so the task has to pass
            // over nodes that are not add entries to reach the key.
            string path = Write("app.config", "<configuration><appSettings><!-- local --><clear /><add key=\"Url\" value=\"old\" /></appSettings></configuration>");
            var task = new AppSettings { BuildEngine = _engine, ConfigPath = path, Changes = new[] { Item("Url", "NewValue", "http://127.0.0.1/") } };

            Assert.True(task.Execute());
            Assert.Contains("key=\"Url\" value=\"http://127.0.0.1/\"", File.ReadAllText(path));
        }

        [Fact]
        public void AppSettings_FailsOnAMissingConfigFile()
        {
            // A config path that does not exist makes Execute return false and log exactly one
            // error.
            Assert.False(new AppSettings { BuildEngine = _engine, ConfigPath = Path.Combine(_dir, "none.config"), Changes = new ITaskItem[0] }.Execute());
            Assert.Single(_engine.Errors);
        }

        [Fact]
        public void XmlWrite_SetsNodesByXPath_AndAnUnmatchedPathOnlyWarns()
        {
            string path = Write("data.xml", "<root><db server=\"old\" /><name>a</name></root>");
            // One run sets both an attribute through @server and an element's text through text().
            var task = new XmlWrite { BuildEngine = _engine, XmlFileName = path, Changes = new[] {
                Item("/root/db/@server", "NewValue", "127.0.0.1"), Item("/root/name/text()", "NewValue", "b") } };
            Assert.True(task.Execute());
            Assert.Contains("<db server=\"127.0.0.1\" />", File.ReadAllText(path));
            Assert.Contains("<name>b</name>", File.ReadAllText(path));

            // The second run targets a node that does not exist: the file must stay byte for byte
            // the same and the task must still succeed. The first run logged no warning, so Single
            // counts only the warning from this run.
            byte[] before = File.ReadAllBytes(path);
            Assert.True(new XmlWrite { BuildEngine = _engine, XmlFileName = path, Changes = new[] { Item("/root/none", "NewValue", "x") } }.Execute());
            Assert.Equal(before, File.ReadAllBytes(path));
            Assert.Single(_engine.Warnings);
        }

        [Fact]
        public void SqlBatchParser_SplitsOnGoLinesOnly()
        {
            // Only the bare go lines split: the lowercase go after the first statement and the
            // final GO end batches, while GO inside the block comment and GOTO after -- stay in
            // the text. The expected second batch joins its lines with CRLF even though the input
            // uses LF.
            string sql = "create table a (x int)\ngo\n/* a\nGO\n*/ insert into a values (1) -- GOTO\nGO";
            Assert.Equal(new[] { "create table a (x int)", "/* a\r\nGO\r\n*/ insert into a values (1) -- GOTO" },
                new SqlBatchParser(sql).Parse());
        }

        [Fact]
        public void MsBuildApiRunner_BuildsAProjectAndReturnsItsLog()
        {
            string project = Write("hello.proj", "<Project xmlns=\"http://schemas.microsoft.com/developer/msbuild/2003\"><Target Name=\"Hello\"><Message Importance=\"high\" Text=\"Hello $(Who)\" /></Target></Project>");
            // The build runs with the temp folder as the current directory, and finally restores
            // the old one because that setting is process-wide.
            string cwd = Environment.CurrentDirectory;
            try
            {
                Environment.CurrentDirectory = _dir;
                // Who is passed as a global property and substituted into the Message text, so the
                // returned log must contain the joined greeting.
                var result = MsBuildApiRunner.BuildProject(project, new Dictionary<string, string> { { "Who", "LiveLink" } });
                Assert.True(result.Success);
                Assert.Contains("Hello LiveLink", result.BuildOutput);
            }
            finally
            {
                Environment.CurrentDirectory = cwd;
            }
        }
    }
}
