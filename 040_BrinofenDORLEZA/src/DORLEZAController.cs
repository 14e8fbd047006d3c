/*
 * Windows Forms dialog that sends DORLEZA commands and shows their progress. A button click checks
 * the typed access code, sends a POSControlMessage carrying today's business date to the
 * configured port, disables the buttons and starts a timer set to that command's timeout. Step
 * events from either consumer add lines to the list. A final success or failure event, or the
 * timer tick, stops the timer, re-enables the buttons and adds a closing line. Dispose detaches
 * the consumer handlers.
 */
using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Brinofen.BusinessObjects.DORLEZA;
using Brinofen.DORLEZA.Consumer;
using Brinofen.DORLEZA.Producer;
using RENVATEC.Utilities;

namespace Brinofen.DORLEZA
{
    /// <summary>
    /// The operator's DORLEZA controller window: behind the access code it sends a day open, a day close or an
    /// employee update to the engine and lists how each step ends (the POS control consumer's response events), or
    /// that no final answer came within the command's timeout.
    /// </summary>
    public class DORLEZAController : Form
    {
        /// <summary>
        /// Name of a system-wide named mutex; every process opening the same name shares one lock.
        /// </summary>
        private const string MutexName = "Brinofen.DORLEZA.DORLEZAController";

        /// <summary>
        /// Either consumer may be null; the constructor and Dispose skip a null one.
        /// </summary>
        private readonly POSControlResponse _consumerPOSControl;
        private readonly POSControlResponse _consumerRDSDisplay;
        private readonly int _dmcPort;
        private readonly string _accessCode;
        private readonly bool _accessCodeCaseSensitive;
        /// <summary>
        /// The three timeouts are in seconds, and Send converts them to timer milliseconds.
        /// </summary>
        private readonly int _dayOpenTimeout;
        private readonly int _dayCloseTimeout;
        private readonly int _employeeUpdateTimeout;

        private readonly TextBox _accessCodeText = new TextBox { Left = 110, Top = 12, Width = 150, UseSystemPasswordChar = true };
        private readonly Button _dayOpenButton = new Button { Text = "Day Open", Left = 12, Top = 44, Width = 120 };
        private readonly Button _dayCloseButton = new Button { Text = "Day Close", Left = 140, Top = 44, Width = 120 };
        private readonly Button _employeeUpdateButton = new Button { Text = "Employee Update", Left = 268, Top = 44, Width = 120 };
        private readonly ListBox _progressList = new ListBox { Left = 12, Top = 80, Width = 376, Height = 160 };
        /// <summary>
        /// A WinForms timer raises Tick on the UI thread. It is stopped by Finish, either on its
        /// first tick or on a final event, so it fires at most once per send.
        /// </summary>
        private readonly System.Windows.Forms.Timer _timeout = new System.Windows.Forms.Timer();

        public DORLEZAController(POSControlResponse consumerPOSControl, POSControlResponse consumerRDSDisplay, int dmcPort, string accessCode,
                                 bool accessCodeCaseSensitive, int dayOpenTimeout, int dayCloseTimeout, int employeeUpdateTimeout)
        {
            _consumerPOSControl = consumerPOSControl;
            _consumerRDSDisplay = consumerRDSDisplay;
            _dmcPort = dmcPort;
            // A null access code becomes an empty one, so AccessGranted then passes only when the
            // text box is empty.
            _accessCode = accessCode ?? string.Empty;
            _accessCodeCaseSensitive = accessCodeCaseSensitive;
            _dayOpenTimeout = dayOpenTimeout;
            _dayCloseTimeout = dayCloseTimeout;
            _employeeUpdateTimeout = employeeUpdateTimeout;

            Text = "DORLEZA Controller";
            ClientSize = new Size(400, 252);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Controls.Add(new Label { Text = "Access code", Left = 12, Top = 15, Width = 90 });
            Controls.AddRange(new Control[] { _accessCodeText, _dayOpenButton, _dayCloseButton, _employeeUpdateButton, _progressList });

            // Each button passes its own timeout field, and all three share Send.
            _dayOpenButton.Click += (sender, e) => Send(MxCommandType.DayOpen, _dayOpenTimeout);
            _dayCloseButton.Click += (sender, e) => Send(MxCommandType.DayClose, _dayCloseTimeout);
            _employeeUpdateButton.Click += (sender, e) => Send(MxCommandType.EmployeeUpdate, _employeeUpdateTimeout);
            // The tick ends the command through the same Finish path as a final event. A final
            // event arriving after a timeout still calls Finish and adds another line.
            _timeout.Tick += (sender, e) => Finish("No answer from DORLEZA within the timeout");

            // The same handlers serve both consumers, so progress from either appears in one list.
            foreach (POSControlResponse consumer in new[] { _consumerPOSControl, _consumerRDSDisplay })
            {
                if (consumer == null)
                    continue;
                consumer.NextCommandEvent += Consumer_StepEvent;
                consumer.RetryEvent += Consumer_StepEvent;
                consumer.SuccessEvent += Consumer_StepEvent;
                consumer.FailureEvent += Consumer_StepEvent;
                consumer.FinalSuccessEvent += Consumer_FinalSuccessEvent;
                consumer.FinalFailureEvent += Consumer_FinalFailureEvent;
            }
        }

        /// <summary>
        /// One controller window at a time: hasLock tells whether this caller holds the named mutex.
        /// </summary>
        public static Mutex GetMutexLock(ref bool hasLock)
        {
            // With initiallyOwned set to false, WaitOne(0) tries the lock without blocking: it
            // returns true when the lock is free and false when another holder has it.
            var mutex = new Mutex(false, MutexName);
            hasLock = mutex.WaitOne(0, false);
            return mutex;
        }

        /// <summary>
        /// The mutex is released only if this caller acquired it, because ReleaseMutex on a mutex
        /// it does not own throws. Close runs in both cases to free the handle.
        /// </summary>
        public static void ReleaseMutexLock(bool hasLock, Mutex mutex)
        {
            if (mutex == null)
                return;
            if (hasLock)
                mutex.ReleaseMutex();
            mutex.Close();
        }

        /// <summary>The access code the operator typed, compared as the AccessCodeCaseSensitive setting says.</summary>
        public bool AccessGranted
        {
            // The comparison is ordinal, and case-insensitive when the setting is off: for
            // example, abc matches ABC only when case sensitivity is disabled.
            get { return string.Equals(_accessCodeText.Text, _accessCode, _accessCodeCaseSensitive ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase); }
        }

        private void Send(MxCommandType type, int timeoutSeconds)
        {
            // A denied attempt is reported and returns before anything is sent or any button is
            // disabled.
            if (!AccessGranted)
            {
                Report("Access code is not valid");
                return;
            }

            try
            {
                var parameters = new MxParameterCollection();
                // The business date is always today's local date, formatted with
                // LiveLinkPOSCommand.DateTimeFormat.
                parameters.Add(new MxParameter { Name = MxParameterType.BusinessDate, Value2 = DateTime.Today.ToString(LiveLinkPOSCommand.DateTimeFormat) });
                // The message is disposed right after SendMessage, and no reply is read here;
                // answers arrive only through the consumer events.
                using (var message = new POSControlMessage(_dmcPort, type, MxCommandSource.Offline, 0, parameters))
                    message.SendMessage();

                // The buttons are disabled only after a successful send, so a send that throws
                // leaves them enabled and starts no timer.
                SetBusy(true);
                Report(string.Format("{0} sent", type));
                // Converts seconds to milliseconds with a floor of one second: 30 gives 30000 ms,
                // while 0 or a negative value gives 1000 ms.
                _timeout.Interval = Math.Max(1, timeoutSeconds) * 1000;
                _timeout.Start();
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DORLEZA, "Exception occurred sending {0} from the DORLEZA controller. Exception: {1}", type, ex.ToString());
                Report(string.Format("{0} not sent: {1}", type, ex.Message));
            }
        }

        private void Consumer_StepEvent(object sender, POSControlCommandArgs args)
        {
            // Step events can come from either consumer's thread; Report marshals them to the UI
            // thread.
            Report(string.Format("{0}: step {1} {2}", args.Type, args.POSCommand.Type, args.POSCommand.Parameters.Status));
        }

        private void Consumer_FinalSuccessEvent(object sender, POSControlResultArgs args)
        {
            Finish(string.Format("{0} completed", args.Type));
        }

        private void Consumer_FinalFailureEvent(object sender, POSControlResultArgs args)
        {
            Finish(string.Format("{0} failed", args.Type));
        }

        private void Finish(string text)
        {
            // Final events arrive on listener threads, so Finish re-posts itself to the UI thread,
            // where the timer and buttons must be changed.
            if (InvokeRequired)
            {
                BeginInvoke(new Action<string>(Finish), text);
                return;
            }
            _timeout.Stop();
            SetBusy(false);
            Report(text);
        }

        private void SetBusy(bool busy)
        {
            // All three buttons share one busy state, so only one command can be in progress from
            // this window.
            _dayOpenButton.Enabled = _dayCloseButton.Enabled = _employeeUpdateButton.Enabled = !busy;
        }

        /// <summary>Adds a line to the progress list; the consumers call from their listener threads.</summary>
        private void Report(string text)
        {
            if (InvokeRequired)
            {
                // BeginInvoke needs a window handle, so a line arriving before the form has a
                // handle, or after it is destroyed, is dropped.
                if (IsHandleCreated)
                    BeginInvoke(new Action<string>(Report), text);
                return;
            }
            _progressList.Items.Add(string.Format("{0:HH:mm:ss} {1}", DateTime.Now, text));
            // Scrolls the list so the newest line is visible.
            _progressList.TopIndex = _progressList.Items.Count - 1;
        }

        protected override void Dispose(bool disposing)
        {
            // The consumers are passed in and not disposed here. Their handlers are detached so
            // they stop calling into this form once it is gone.
            if (disposing)
            {
                foreach (POSControlResponse consumer in new[] { _consumerPOSControl, _consumerRDSDisplay })
                {
                    if (consumer == null)
                        continue;
                    consumer.NextCommandEvent -= Consumer_StepEvent;
                    consumer.RetryEvent -= Consumer_StepEvent;
                    consumer.SuccessEvent -= Consumer_StepEvent;
                    consumer.FailureEvent -= Consumer_StepEvent;
                    consumer.FinalSuccessEvent -= Consumer_FinalSuccessEvent;
                    consumer.FinalFailureEvent -= Consumer_FinalFailureEvent;
                }
                _timeout.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
