/*
 * Shows one message in a top-most fixed dialog: a formatted text block in a colored label, a line
 * telling the user what to do, and an Acknowledge button. The constructor builds the controls and
 * then fills them through SetMessage, which chooses the error layout or the
 * success-with-conditions layout and stores the values it shows. UpdateMessage lets another thread
 * replace the content by running SetMessage on the form's own thread. Pressing Acknowledge logs
 * the stored type and message, sets Acknowledged and closes the form.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.DORLEZA;

namespace Brinofen.DORLEZA
{
    public class DORLEZAMessageBox : System.Windows.Forms.Form
    {
        private const string _errorTitle = "Error!";
        private const string _errorActionMessage = "Fix the above issue and re-attempt this action from your work flow";
        private const string _informationTitle = @"Information";
        private const string _informationActionMessage = @"No action is required to fix this issue";
        /// <summary>
        /// These hold the last values passed to SetMessage so that the Acknowledge handler can log
        /// what the user confirmed.
        /// </summary>
        private MessageBoxType _type;
        private string _errorType;
        private string _message;
        private int _code;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// This is false after every SetMessage call and becomes true only when the button is
        /// pressed, so a replaced message must be acknowledged again.
        /// </summary>
        private bool _acknowledged;
        private System.Windows.Forms.Label labelAction;
        private System.Windows.Forms.Button buttonAcknowledge;
        private System.Windows.Forms.Label labelMessage;
        public bool Acknowledged
        {
            get
            {
                return _acknowledged;
            }
        }
        /// <summary>
        /// It matches SetMessage's signature so that UpdateMessage can pass SetMessage to Invoke.
        /// </summary>
        public delegate void MessageUpdate(DORLEZAMessageBox.MessageBoxType type, string errorType, string message, int code);
        public enum MessageBoxType
        {
            Error,
            SuccessWithConditions
        }

        public DORLEZAMessageBox(MessageBoxType type, string errorType, string message, int code)
        {
            // The controls must exist before SetMessage writes to the labels.
            InitializeComponent();
            SetMessage(type, errorType, message, code);
        }

        public void UpdateMessage(DORLEZAMessageBox.MessageBoxType type, string errorType, string message, int code)
        {
            // Invoke runs SetMessage on the thread that owns the form's handle and waits for it to
            // finish. It throws if that handle has not been created yet.
            this.Invoke(new DORLEZAMessageBox.MessageUpdate(SetMessage), new object[] { type, errorType, message, code });
        }

        private void SetMessage(DORLEZAMessageBox.MessageBoxType type, string errorType, string message, int code)
        {
            switch (type)
            {
                case MessageBoxType.Error:
                    SetErrorMessage(errorType, message, code);
                    break;
                case MessageBoxType.SuccessWithConditions:
                    SetSuccessWithConditionsMessage(errorType, message, code);
                    break;
                default:
                    // This is reached only for values cast into the enum that fall outside its two
                    // members.
                    throw new System.NotImplementedException(String.Format(@"Message type of:[{0}] is not implemented.", type.ToString()));
            }
        }

        private void SetErrorMessage(string errorType, string errorMessage, int code)
        {
            _acknowledged = false;
            _errorType = errorType;
            _type = MessageBoxType.Error;
            _code = code;
            _message = errorMessage;

            // These overwrite the designer's default title and action text, so the latest call
            // decides what is shown.
            this.Text = _errorTitle;
            labelMessage.Text = FormatMessage(_type, _errorType, _message, _code);
            labelMessage.BackColor = System.Drawing.Color.LightPink;
            labelAction.Text = _errorActionMessage;
        }

        private void SetSuccessWithConditionsMessage(string errorType, string informationMessage, int code)
        {
            _acknowledged = false;
            _errorType = errorType;
            _type = MessageBoxType.SuccessWithConditions;
            _code = code;
            _message = informationMessage;

            this.Text = _informationTitle;
            labelMessage.Text = FormatMessage(_type, _errorType, _message, _code);
            labelMessage.BackColor = System.Drawing.Color.LightGreen;
            labelAction.Text = _informationActionMessage;
        }

        private string FormatMessage(MessageBoxType type, string errorType, string message, int code)
        {
            // For example, Error, "Timeout", "No reply" and 7 give "Error - Timeout", a blank
            // line, "No reply", a blank line, then "Return Code (7)". Any type other than Error
            // starts with "Information" instead.
            return string.Format("{0} - {1}\r\n\r\n{2}\r\n\r\nReturn Code ({3})",
                type == MessageBoxType.Error ? "Error" : _informationTitle,
                errorType,
                message,
                code);
        }

        private void buttonAcknowledge_Click(object sender, EventArgs e)
        {
            MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "Acknowledged DORLEZA message. Type:[{0}], message:[{1}]", _type.ToString(), _message);
            _acknowledged = true;
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// This is the designer layout. Both labels and the button share one font, and the form is
        /// a fixed dialog with no minimize or maximize box, centered on screen and kept above other
        /// windows.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DORLEZAMessageBox));
            this.labelAction = new System.Windows.Forms.Label();
            this.buttonAcknowledge = new System.Windows.Forms.Button();
            this.labelMessage = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // labelAction
            // 
            this.labelAction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelAction.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelAction.Location = new System.Drawing.Point(5, 208);
            this.labelAction.Name = "labelAction";
            this.labelAction.Size = new System.Drawing.Size(530, 23);
            this.labelAction.TabIndex = 1;
            this.labelAction.Text = "Fix the above issue and re-attempt this action from your work flow";
            // 
            // buttonAcknowledge
            // 
            this.buttonAcknowledge.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonAcknowledge.Location = new System.Drawing.Point(384, 234);
            this.buttonAcknowledge.Name = "buttonAcknowledge";
            this.buttonAcknowledge.Size = new System.Drawing.Size(151, 29);
            this.buttonAcknowledge.TabIndex = 2;
            this.buttonAcknowledge.Text = "Acknowledge";
            this.buttonAcknowledge.UseVisualStyleBackColor = true;
            this.buttonAcknowledge.Click += new System.EventHandler(this.buttonAcknowledge_Click);
            // 
            // labelMessage
            // 
            this.labelMessage.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.labelMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelMessage.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelMessage.Location = new System.Drawing.Point(5, 6);
            this.labelMessage.Name = "labelMessage";
            this.labelMessage.Size = new System.Drawing.Size(530, 197);
            this.labelMessage.TabIndex = 3;
            // 
            // DORLEZAMessageBox
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(541, 267);
            this.Controls.Add(this.labelMessage);
            this.Controls.Add(this.buttonAcknowledge);
            this.Controls.Add(this.labelAction);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(710, 330);
            this.MinimizeBox = false;
            this.Name = "DORLEZAMessageBox";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Error!";
            this.TopMost = true;
            this.ResumeLayout(false);
        }
    }
}
