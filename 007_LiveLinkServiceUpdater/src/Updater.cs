/*
 * Runs the updater engine as a Windows service: OnStart creates a new UpdaterEngine, custom
 * control codes go to it, and OnStop stops it. An exception left unhandled anywhere in the process
 * is recorded and stops the engine, so the next OnStop fails instead.
 */
using System.ServiceProcess;
using RENVATEC.Utilities;

namespace LiveLinkServiceUpdater
{
    public partial class Updater : ServiceBase
    {
        private UpdaterEngine _updaterEngine = null;
        private System.Exception _asyncException = null;

        public Updater()
        {
            System.AppDomain.CurrentDomain.UnhandledException += new System.UnhandledExceptionEventHandler(UnhandledExceptionHandler);
            InitializeComponent();
        }

        private void UnhandledExceptionHandler(object sender, System.UnhandledExceptionEventArgs e)
        {
            // If we caught an async exception - we need to allow service to stop itself and
            // fail so that recovery mechanism restarts service
            _asyncException = e.ExceptionObject as System.Exception;
            _updaterEngine.Stop();
        }

        /// <summary>
        /// With a recorded exception the stack trace is logged and the throw makes the stop fail;
        /// the engine is not stopped again here.
        /// </summary>
        protected override void OnStop()
        {
            if (_asyncException != null)
            {
                MxLogger.LogInformation(MxLogger.LogCategory.General, 0, 0, "Unhandled exception in LiveLink Update Service", null, _asyncException.StackTrace);
                throw new System.InvalidOperationException("Unhandled exception in LiveLink Update Service", _asyncException);
            }

            _updaterEngine.Stop();
        }

        protected override void OnStart(string[] args)
        {
            _updaterEngine = new UpdaterEngine();
            _updaterEngine.Start(args);
        }

        protected override void OnCustomCommand(int command)
        {
            // False comes back only for codes the engine does not define.
            if (!_updaterEngine.CustomCommand(command))
            {
                base.OnCustomCommand(command);
            }
        }
    }
}
