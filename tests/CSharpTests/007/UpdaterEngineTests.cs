using System;
using System.Linq;
using LiveLinkServiceUpdater;
using Microsoft.Win32;
using NLog;
using NLog.Config;
using NLog.Targets;
using Xunit;

namespace LiveLink.Tests.ServiceUpdater
{
    /// <summary>
    /// 007: commands 128/129 as the service receives them (OnStart, then OnCustomCommand), read from the log. The folder
    /// comes from HKLM\SYSTEM\CurrentControlSet\services\MXLIVELINK\ImagePath in Mono's registry (written as root; a value
    /// there before is put back), written under the very name the updater opens, trailing backslash included: Mono caches
    /// a key per name, so a write under another spelling is not seen in this process. Mono's ServiceController throws
    /// NotImplementedException for every member, so each command ends at the first touch of the service, before the
    /// Upgrade copy (config skip, read-only overwrite), which no test can reach here.
    /// </summary>
    public class UpdaterEngineTests : IDisposable
    {
        private const string Key = @"SYSTEM\CurrentControlSet\services\MXLIVELINK\";
        private readonly object _savedImagePath = Registry.LocalMachine.OpenSubKey(Key)?.GetValue("ImagePath");
        private readonly MemoryTarget _log = new MemoryTarget { Layout = "${logger}|${message}" };

        private class Service : Updater
        {
            public Service() { OnStart(new string[0]); }
            public void Command(int command) { OnCustomCommand(command); }
        }

        public UpdaterEngineTests()
        {
            var config = new LoggingConfiguration();
            config.AddTarget("memory", _log);
            config.LoggingRules.Add(new LoggingRule("*", LogLevel.Trace, _log));
            LogManager.Configuration = config;
        }

        public void Dispose()
        {
            LogManager.Configuration = null;
            Registry.LocalMachine.DeleteSubKeyTree(Key, false);
            if (_savedImagePath != null)
            {
                Registry.LocalMachine.CreateSubKey(Key).SetValue("ImagePath", _savedImagePath);
            }
        }

        // The updater's own lines (its logger name), apart from what other tests log meanwhile.
        private string[] Lines => _log.Logs.Where(l => l.StartsWith("LiveLinkServiceUpdater|")).ToArray();
        private string Log => string.Join("\n", Lines);

        [Fact]
        public void Update_TakesTheFolderFromTheQuotedImagePath_ThenGoesToStopTheService()
        {
            Registry.LocalMachine.CreateSubKey(Key).SetValue("ImagePath", "\"/opt/live link/LiveLink.exe\"");

            new Service().Command(128);

            Assert.Contains("LiveLink service location:[/opt/live link]", Log);
            Assert.Contains("UpdaterEngine.StopService", Log);
            Assert.DoesNotContain("Upgrade", Log);
        }

        [Fact]
        public void Update_WithoutTheServiceKeyOrItsImagePath_EndsBeforeTheService()
        {
            Registry.LocalMachine.DeleteSubKeyTree(Key, false);
            new Service().Command(128);
            Registry.LocalMachine.CreateSubKey(Key).SetValue("Start", 2);
            new Service().Command(128);

            Assert.Equal(2, Lines.Count(l => l.EndsWith("|Updating service...")));
            Assert.DoesNotContain("location", Log);
            Assert.DoesNotContain("processing custom command", Log);
        }

        [Fact]
        public void Restart129_GoesToTheRestart_UndefinedCodesBackToTheServiceBase()
        {
            var engine = new UpdaterEngine();

            Assert.True(engine.CustomCommand(129));
            Assert.False(engine.CustomCommand(127));

            Assert.Contains("UpdaterEngine.RestartService", Log);
            Assert.DoesNotContain("Updating service", Log);
        }
    }
}
