using System.IO;
using System.Threading;

namespace Brinofen.POS.Radiant
{
    public class RadiantListener
    {
        private FileSystemWatcher _fileWatcher;
        /// <summary>
        /// Checked again in the handler, so events already queued when Stop runs are dropped.
        /// </summary>
        private bool _listening = false;

        public bool Listening { get { return _listening; } }

        public event FileSystemEventHandler FileCreated;

        /// <summary>
        /// This runs on a watcher thread, and the half-second sleep below blocks that thread for
        /// each event.
        /// </summary>
        private void FileWatcher_Created(object sender, FileSystemEventArgs e)
        {
            // Do nothing if we are not monitoring
            if (_listening == false)
                return;

            // Do nothing if there are no subscribers
            if (FileCreated == null)
                return;

            // First see if the file name is in one of our desired naming formats, otherwise do nothing
            if (RadiantPOS.FileReadyForImmediateProcessing(e.Name) == false)
                return;

            // Wait half a second before doing anything with the file
            Thread.Sleep(500);

            // Make sure the file still exists before processing it (could have been deleted)
            if (File.Exists(e.FullPath) == false)
                return;

            // Check system and do nothing if not ready
            if (RadiantPOS.SystemReadyForImmediateProcessing() == false)
                return;

            // Notify subscribers
            FileCreated(sender, e);
        }

        public RadiantListener()
        {
            _fileWatcher = new FileSystemWatcher();
            _fileWatcher.Path = RadiantConfiguration.RadiantLiteSumXMLFilePath;
            _fileWatcher.NotifyFilter = NotifyFilters.LastWrite;
            _fileWatcher.Filter = "LiteSumToThirdParty*.xml";
            // The handler is attached to Changed, not Created. With only LastWrite in the filter,
            // a single file can raise it several times while it is written, so subscribers may be
            // notified more than once per file.
            _fileWatcher.Changed += new FileSystemEventHandler(FileWatcher_Created);
        }

        public void Start()
        {
            // When the file watcher is disabled in configuration, Start leaves everything off and
            // Listening stays false.
            if (RadiantConfiguration.RadiantEnableFileWatcher)
            {
                _fileWatcher.EnableRaisingEvents = true;
                _listening = true;
            }
        }

        public void Stop()
        {
            _fileWatcher.EnableRaisingEvents = false;
            _listening = false;
        }
    }
}
