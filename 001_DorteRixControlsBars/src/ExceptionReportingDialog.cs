/*
 * Shows an exception in a resizable dialog: its message beside an icon, its full text in a
 * read-only scrolling box, and one Close button that both accepts and cancels.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Reports an exception caught by the controls; shown modally by
    /// <see cref="ExceptionHandler.Process"/>.
    /// </summary>
    internal class ExceptionReportingDialog : Form
    {
        #region Fields

        private PictureBox pictureBoxImage;
        private Label labelMessage;
        private TextBox textBoxDetails;
        private Button buttonClose;

        #endregion

        #region Constructors

        /// <summary>
        /// Creates the dialog for an exception.
        /// </summary>
        /// <param name="exception">The exception to report: its message is shown on top and its
        /// full text (type, inner exceptions and stack trace) below</param>
        public ExceptionReportingDialog(Exception exception)
        {
            // Must run first, because it creates the label and text box filled below.
            InitializeComponent();
            labelMessage.Text = exception.Message;
            // CR LF is replaced before lone LF so no break is doubled; every break then becomes
            // Environment.NewLine, which a multiline TextBox shows as a new line.
            textBoxDetails.Text = exception.ToString().Replace("\r\n", "\n").Replace("\n", Environment.NewLine);
        }

        #endregion

        #region Private Methods

        private void InitializeComponent()
        {
            this.pictureBoxImage = new PictureBox();
            this.labelMessage = new Label();
            this.textBoxDetails = new TextBox();
            this.buttonClose = new Button();
            this.SuspendLayout();
            // 
            // pictureBoxImage
            // 
            this.pictureBoxImage.Image = Properties.Resources.ExceptionReportingDialogImage;
            this.pictureBoxImage.Location = new Point(12, 12);
            this.pictureBoxImage.Name = "pictureBoxImage";
            this.pictureBoxImage.Size = new Size(48, 48);
            this.pictureBoxImage.SizeMode = PictureBoxSizeMode.CenterImage;
            this.pictureBoxImage.TabStop = false;
            // 
            // labelMessage
            // 
            this.labelMessage.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.labelMessage.Location = new Point(72, 12);
            this.labelMessage.Name = "labelMessage";
            this.labelMessage.Size = new Size(400, 48);
            // 
            // textBoxDetails
            // 
            this.textBoxDetails.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.textBoxDetails.Location = new Point(12, 72);
            this.textBoxDetails.Multiline = true;
            this.textBoxDetails.Name = "textBoxDetails";
            this.textBoxDetails.ReadOnly = true;
            this.textBoxDetails.ScrollBars = ScrollBars.Both;
            this.textBoxDetails.Size = new Size(460, 180);
            this.textBoxDetails.TabIndex = 1;
            this.textBoxDetails.WordWrap = false;
            // 
            // buttonClose
            // 
            this.buttonClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.buttonClose.DialogResult = DialogResult.Cancel;
            this.buttonClose.Location = new Point(397, 264);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new Size(75, 23);
            this.buttonClose.TabIndex = 0;
            this.buttonClose.Text = "Close";
            // 
            // ExceptionReportingDialog
            // 
            this.AcceptButton = this.buttonClose;
            this.CancelButton = this.buttonClose;
            this.ClientSize = new Size(484, 299);
            this.Controls.Add(this.pictureBoxImage);
            this.Controls.Add(this.labelMessage);
            this.Controls.Add(this.textBoxDetails);
            this.Controls.Add(this.buttonClose);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new Size(300, 200);
            this.Name = "ExceptionReportingDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Error";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
