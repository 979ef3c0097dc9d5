/*
 * Builds the drop-down panel of a property editor for BackgroundFadeLocation: five flat buttons
 * stacked 30 pixels apart, with Edge at the top and Middle at the bottom. The constructor colours
 * the button for the current value orange. Clicking a button stores the matching enum value in
 * ExtendedBackgroundFadeLocation and closes the drop-down through the editor service passed to the
 * constructor.
 */
#region usings

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel.Design;

#endregion

namespace DorteRix.Controls.Bars
{
    internal class FadeLocationTypeEditorControl : UserControl
    {
        #region Constants And Fields

        #region Fields

        // required for the designer
        private IContainer components;

        private Panel panel;

        private Button buttonMiddle;
        private Button buttonNearMiddle;
        private Button buttonQuarter;
        private Button buttonNearEdge;
        private Button buttonEdge;
        private BackgroundFadeLocation pExtendedBackgroundFadeLocation;

        /// <summary>
        /// Used only to close the drop-down once a choice is made.
        /// </summary>
        private IWindowsFormsEditorService pEditorService;

        #endregion

        #endregion

        #region Methods

        #region Methods - Protected

        /// <summary>Releases the unmanaged resources used by the class and optionally releases the managed resources.</summary>
        /// <param name="disposing">
        /// If true, releases both managed and unmanaged resources, otherwise only unmanaged resources should be released</param>
        protected override void Dispose(Boolean disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
                base.Dispose(disposing);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        // required for the designer
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(typeof (FadeLocationTypeEditorControl));
            this.panel = new System.Windows.Forms.Panel();
            this.buttonMiddle = new System.Windows.Forms.Button();
            this.buttonNearMiddle = new System.Windows.Forms.Button();
            this.buttonQuarter = new System.Windows.Forms.Button();
            this.buttonNearEdge = new System.Windows.Forms.Button();
            this.buttonEdge = new System.Windows.Forms.Button();
            this.panel.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel
            // 
            this.panel.Controls.Add(this.buttonMiddle);
            this.panel.Controls.Add(this.buttonNearMiddle);
            this.panel.Controls.Add(this.buttonQuarter);
            this.panel.Controls.Add(this.buttonNearEdge);
            this.panel.Controls.Add(this.buttonEdge);
            this.panel.Location = new System.Drawing.Point(0, 0);
            this.panel.Name = "panel";
            this.panel.Size = new System.Drawing.Size(62, 151);
            this.panel.TabIndex = 0;
            // 
            // buttonMiddle
            // 
            this.buttonMiddle.BackColor = Color.Transparent;
            this.buttonMiddle.FlatAppearance.BorderSize = 0;
            this.buttonMiddle.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(255, 128, 0);
            this.buttonMiddle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.buttonMiddle.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttonMiddle.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular,
                                                             System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            this.buttonMiddle.Image =
                ((System.Drawing.Image) (resources.GetObject("buttonMiddle.Image")));
            this.buttonMiddle.Location = new System.Drawing.Point(0, 120);
            this.buttonMiddle.Name = "buttonMiddle";
            this.buttonMiddle.Size = new System.Drawing.Size(61, 30);
            this.buttonMiddle.TabIndex = 9;
            this.buttonMiddle.Text = "Middle";
            this.buttonMiddle.UseVisualStyleBackColor = false;
            this.buttonMiddle.Click += new System.EventHandler(this.button_Click);
            // 
            // buttonNearMiddle
            // 
            this.buttonNearMiddle.BackColor = Color.Transparent;
            this.buttonNearMiddle.FlatAppearance.BorderSize = 0;
            this.buttonNearMiddle.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(255, 128, 0);
            this.buttonNearMiddle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.buttonNearMiddle.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttonNearMiddle.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular,
                                                                 System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            this.buttonNearMiddle.Image =
                ((System.Drawing.Image) (resources.GetObject("buttonNearMiddle.Image")));
            this.buttonNearMiddle.Location = new System.Drawing.Point(0, 90);
            this.buttonNearMiddle.Name = "buttonNearMiddle";
            this.buttonNearMiddle.Size = new System.Drawing.Size(61, 30);
            this.buttonNearMiddle.TabIndex = 8;
            this.buttonNearMiddle.Text = "NearMiddle";
            this.buttonNearMiddle.UseVisualStyleBackColor = false;
            this.buttonNearMiddle.Click += new System.EventHandler(this.button_Click);
            // 
            // buttonQuarter
            // 
            this.buttonQuarter.BackColor = Color.Transparent;
            this.buttonQuarter.FlatAppearance.BorderSize = 0;
            this.buttonQuarter.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(255, 128, 0);
            this.buttonQuarter.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.buttonQuarter.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttonQuarter.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular,
                                                              System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            this.buttonQuarter.Image =
                ((System.Drawing.Image) (resources.GetObject("buttonQuarter.Image")));
            this.buttonQuarter.Location = new System.Drawing.Point(0, 60);
            this.buttonQuarter.Name = "buttonQuarter";
            this.buttonQuarter.Size = new System.Drawing.Size(61, 30);
            this.buttonQuarter.TabIndex = 7;
            this.buttonQuarter.Text = "Quarter";
            this.buttonQuarter.UseVisualStyleBackColor = false;
            this.buttonQuarter.Click += new System.EventHandler(this.button_Click);
            // 
            // buttonNearEdge
            // 
            this.buttonNearEdge.BackColor = Color.Transparent;
            this.buttonNearEdge.FlatAppearance.BorderSize = 0;
            this.buttonNearEdge.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(255, 128, 0);
            this.buttonNearEdge.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.buttonNearEdge.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttonNearEdge.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular,
                                                               System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            this.buttonNearEdge.Image =
                ((System.Drawing.Image) (resources.GetObject("buttonNearEdge.Image")));
            this.buttonNearEdge.Location = new System.Drawing.Point(0, 30);
            this.buttonNearEdge.Name = "buttonNearEdge";
            this.buttonNearEdge.Size = new System.Drawing.Size(61, 30);
            this.buttonNearEdge.TabIndex = 6;
            this.buttonNearEdge.Text = "NearEdge";
            this.buttonNearEdge.UseVisualStyleBackColor = false;
            this.buttonNearEdge.Click += new System.EventHandler(this.button_Click);
            // 
            // buttonEdge
            // 
            this.buttonEdge.BackColor = Color.Transparent;
            this.buttonEdge.FlatAppearance.BorderSize = 0;
            this.buttonEdge.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(255, 128, 0);
            this.buttonEdge.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.buttonEdge.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttonEdge.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular,
                                                           System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            this.buttonEdge.ForeColor = System.Drawing.Color.Black;
            this.buttonEdge.Image =
                ((System.Drawing.Image) (resources.GetObject("buttonEdge.Image")));
            this.buttonEdge.Location = new System.Drawing.Point(0, 0);
            this.buttonEdge.Name = "buttonEdge";
            this.buttonEdge.Size = new System.Drawing.Size(61, 30);
            this.buttonEdge.TabIndex = 5;
            this.buttonEdge.Text = "Edge";
            this.buttonEdge.UseVisualStyleBackColor = false;
            this.buttonEdge.Click += new System.EventHandler(this.button_Click);
            // 
            // FadeLocationTypeEditorControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel);
            this.Name = "FadeLocationTypeEditorControl";
            this.Size = new System.Drawing.Size(62, 151);
            this.Load += new System.EventHandler(this.FadeLocationTypeEditorControl_Load);
            this.panel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        #region Methods - Protected

        #region Methods - Public

        public BackgroundFadeLocation ExtendedBackgroundFadeLocation
        {
            set { pExtendedBackgroundFadeLocation = value; }
            get { return pExtendedBackgroundFadeLocation; }
        }

        #endregion

        #endregion

        #region Methods - Private

        private void SelectFadeLocationButton()
        {
            Color color = Color.Orange;

            // Only the current value's button is coloured; any other value leaves all buttons
            // transparent.
            switch (pExtendedBackgroundFadeLocation)
            {
                case BackgroundFadeLocation.Edge:
                    buttonEdge.BackColor = color;
                    break;
                case BackgroundFadeLocation.NearEdge:
                    buttonNearEdge.BackColor = color;
                    break;
                case BackgroundFadeLocation.Quarter:
                    buttonQuarter.BackColor = color;
                    break;
                case BackgroundFadeLocation.NearMiddle:
                    buttonNearMiddle.BackColor = color;
                    break;
                case BackgroundFadeLocation.Middle:
                    buttonMiddle.BackColor = color;
                    break;
            }
        }

        private void button_Click(object sender, EventArgs e)
        {
            // The enum value comes from the button's name without its first six characters, the
            // length of "button", so buttonNearMiddle gives NearMiddle. A button whose name suffix
            // is not an enum member name makes Enum.Parse throw.
            Control control = sender as Button;

            pExtendedBackgroundFadeLocation =
                (BackgroundFadeLocation) Enum.Parse(typeof (BackgroundFadeLocation), control.Name.Substring(6));
            pEditorService.CloseDropDown();
        }

        #endregion

        #endregion

        #region Events

        #region Events - Private

        private void FadeLocationTypeEditorControl_Load(object sender, EventArgs e)
        {
            // Centres the panel by adding half the spare space to the control's Left and Top,
            // clamped at zero. At the designed size of 62 by 151, the spare space is zero.
            int left = Left + (Width - panel.Width)/2;
            int top = Top + (Height - panel.Height)/2;
            if (left < 0)
                left = 0;

            if (top < 0)
                top = 0;

            panel.Left = left;
            panel.Top = top;
        }

        #endregion

        #endregion

        #region Constructors

        public FadeLocationTypeEditorControl(IWindowsFormsEditorService editorService,
                                             BackgroundFadeLocation backgroundFadeLocation)
        {
            InitializeComponent();
            pExtendedBackgroundFadeLocation = backgroundFadeLocation;
            pEditorService = editorService;
            // Runs after both the buttons and the value are set, because it reads
            // pExtendedBackgroundFadeLocation to choose which button to colour.
            SelectFadeLocationButton();
        }

        #endregion
    }
}
