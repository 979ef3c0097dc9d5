/*
 * Builds a fixed-size dialog in code and then fills its licence label from a formatted
 * description. The OK button is both the accept and the cancel button, so Enter and Esc each close
 * it with OK.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DorteRix.Common.Licensing;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Shows the licence state of a licensed control; opened by the "About" designer verb.
    /// </summary>
    internal class AboutDialog : Form
    {
        #region Fields

        private PictureBox pictureBoxInfo;
        private Label labelTitle;
        private Label labelLicense;
        private Button buttonOK;

        #endregion

        #region Constructors

        /// <summary>
        /// Creates the dialog for a licence.
        /// </summary>
        /// <param name="license">The licence of the control; null when the control is not licensed
        /// (for example a subclass, which the licence provider never grants a licence)</param>
        public AboutDialog(DorteRixLicense license)
        {
            InitializeComponent();
            // Runs after InitializeComponent, which creates labelLicense; in the other order the
            // label would still be null.
            labelLicense.Text = GetLicenseText(license);
        }

        #endregion

        #region Private Methods

        private void InitializeComponent()
        {
            this.pictureBoxInfo = new PictureBox();
            this.labelTitle = new Label();
            this.labelLicense = new Label();
            this.buttonOK = new Button();
            this.SuspendLayout();
            // 
            // pictureBoxInfo
            // 
            this.pictureBoxInfo.Image = Properties.Resources.info_24;
            this.pictureBoxInfo.Location = new Point(12, 12);
            this.pictureBoxInfo.Name = "pictureBoxInfo";
            this.pictureBoxInfo.Size = new Size(24, 24);
            this.pictureBoxInfo.SizeMode = PictureBoxSizeMode.CenterImage;
            this.pictureBoxInfo.TabStop = false;
            // 
            // labelTitle
            // 
            this.labelTitle.AutoSize = true;
            this.labelTitle.Font = new Font(this.Font, FontStyle.Bold);
            this.labelTitle.Location = new Point(48, 12);
            this.labelTitle.Name = "labelTitle";
            this.labelTitle.Text = "Licence information";
            // 
            // labelLicense
            // 
            this.labelLicense.Location = new Point(48, 36);
            this.labelLicense.Name = "labelLicense";
            this.labelLicense.Size = new Size(260, 80);
            // 
            // buttonOK
            // 
            this.buttonOK.DialogResult = DialogResult.OK;
            this.buttonOK.Location = new Point(233, 124);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new Size(75, 23);
            this.buttonOK.TabIndex = 0;
            this.buttonOK.Text = "OK";
            // 
            // AboutDialog
            // 
            this.AcceptButton = this.buttonOK;
            this.CancelButton = this.buttonOK;
            this.ClientSize = new Size(320, 159);
            this.Controls.Add(this.pictureBoxInfo);
            this.Controls.Add(this.labelTitle);
            this.Controls.Add(this.labelLicense);
            this.Controls.Add(this.buttonOK);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AboutDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "About";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Describes a licence: release or trial (with the trial days left), product code,
        /// release date and identifier.
        /// </summary>
        private static string GetLicenseText(DorteRixLicense license)
        {
            if (license == null)
                return "This component is not licensed.";

            // TrailDays is shown only for a trial, so a release licence prints no day count.
            string state = license.IsTrial
                ? String.Format(CultureInfo.CurrentCulture, "Trial licence, {0} day(s) left", license.TrailDays)
                : "Release licence";
            // The \n separators break the text into four lines inside the 260 by 80 label,
            // formatted with the current culture.
            return String.Format(CultureInfo.CurrentCulture, "{0}\nProduct code: {1}\nRelease date: {2}\nIdentifier: {3}",
                state, license.ProductCode, license.ReleaseDate, license.Identifier);
        }

        #endregion
    }
}
