/*
 * Keeps at most one DORLEZAMessageBox open through a single shared view object. The first Show
 * creates the form and starts a dedicated thread that runs its message loop. Later calls made
 * while that form is open replace its content instead of opening another form. When the form
 * closes, the thread's cleanup clears the reference, so the next Show starts a new form and
 * thread. Failures are logged and never reach the caller.
 */
using System;
using RENVATEC.Utilities;
using System.Threading;

namespace Brinofen.DORLEZA
{
    public class DORLEZAMessageBoxView
    {
        private Thread _messageBoxThread;
        private DORLEZAMessageBox _messageBox;

        private static DORLEZAMessageBoxView _messageBoxInstance = null;

        private DORLEZAMessageBoxView()
        { 
        }

        public static DORLEZAMessageBoxView GetInstance()
        {
            if (_messageBoxInstance == null)
            {
                _messageBoxInstance = new DORLEZAMessageBoxView();
                return _messageBoxInstance;
            }
            return _messageBoxInstance;
        }

        /// <summary>
        /// This only drops the shared reference. A box that is already open keeps running, and the
        /// next GetInstance call returns a new view object.
        /// </summary>
        public static void ReleaseInstance()
        {
            _messageBoxInstance = null;
        }

        public void Show(DORLEZAMessageBox.MessageBoxType type, string errorType, string message, int code)
        {
            try
            {
                MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "Showing DORLEZA message");
                // This is null before the first call, and again after Run's cleanup once the
                // previous box has closed.
                if (_messageBox == null)
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "Creating new DORLEZA message box");

                    _messageBox = new DORLEZAMessageBox(type, errorType, message, code);

                    _messageBoxThread = new Thread(new ThreadStart(Run));
                    _messageBoxThread.Start();
                }
                else
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "Updating DORLEZA message box");

                    // This goes through Invoke onto the box's own thread instead of touching its
                    // controls from the calling thread.
                    _messageBox.UpdateMessage(type, errorType, message, code);
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DORLEZA, "Exception occurred showing message box. Type:[{0}] Message:[{1}]. Exception: {2}", type, message, ex.ToString());
            }
            MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "End of Show() DORLEZA message box");
        }

        private void Run()
        {
            try
            {
                MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "Running DORLEZA message box");
                // This blocks the thread until the form closes. The finally block then clears the
                // state so the next Show builds a new box.
                System.Windows.Forms.Application.Run(_messageBox);
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DORLEZA, "Exception occurred running message box. Exception: {0}", ex.ToString());
            }
            finally
            {
                MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "Completed running DORLEZA message box");

                _messageBox.Close();
                _messageBox = null;
            }
        }
    }
}
