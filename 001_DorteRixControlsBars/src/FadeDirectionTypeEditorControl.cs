/*
 * A drop-down picker for a FadeDirection value, shown through an IWindowsFormsEditorService. The
 * constructor builds eight flat 41x41 buttons in a 123x123 panel laid out as a compass, stores the
 * starting value and colours that value's button orange. A click turns the clicked button's name
 * into a FadeDirection, stores it and closes the drop-down, so FadeDirection then holds the picked
 * value. When the control loads, its panel is centred.
 */
#region usings

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;

#endregion

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Drop-down picker for a FadeDirection: eight buttons laid out as a compass, each closing the
    /// drop-down with its direction.
    /// </summary>
    internal class FadeDirectionTypeEditorControl : UserControl
    {
        #region Constants And Fields

        #region Fields

        // required for the designer
        private IContainer components;

        private Panel panel;

        private Button buttonNW;
        private Button buttonN;
        private Button buttonNE;
        private Button buttonW;
        private Button buttonE;
        private Button buttonSW;
        private Button buttonS;
        private Button buttonSE;
        /// <summary>
        /// The value shown when the picker opens, replaced by the clicked direction and exposed
        /// through FadeDirection.
        /// </summary>
        private FadeDirection pFadeDirection;

        /// <summary>
        /// Only used to close the drop-down after a click; button_Click calls it without a null
        /// check, so the constructor must be given a service.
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
            // Any exception from disposal goes to ExceptionHandler.Process instead of reaching the
            // caller.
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

        // The images come from the project resources, so no per-control resource file is needed.
        private void InitializeComponent()
        {
            this.panel = new System.Windows.Forms.Panel();
            this.buttonNW = new System.Windows.Forms.Button();
            this.buttonN = new System.Windows.Forms.Button();
            this.buttonNE = new System.Windows.Forms.Button();
            this.buttonW = new System.Windows.Forms.Button();
            this.buttonE = new System.Windows.Forms.Button();
            this.buttonSW = new System.Windows.Forms.Button();
            this.buttonS = new System.Windows.Forms.Button();
            this.buttonSE = new System.Windows.Forms.Button();
            this.panel.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel
            // 
            this.panel.Controls.Add(this.buttonNW);
            this.panel.Controls.Add(this.buttonN);
            this.panel.Controls.Add(this.buttonNE);
            this.panel.Controls.Add(this.buttonW);
            this.panel.Controls.Add(this.buttonE);
            this.panel.Controls.Add(this.buttonSW);
            this.panel.Controls.Add(this.buttonS);
            this.panel.Controls.Add(this.buttonSE);
            this.panel.Location = new System.Drawing.Point(0, 0);
            this.panel.Name = "panel";
            this.panel.Size = new System.Drawing.Size(123, 123);
            this.panel.TabIndex = 0;
            // 
            // the eight compass buttons; the centre cell stays empty
            // 
            SetupButton(this.buttonNW, "buttonNW", "NW", Properties.Resources.FadeNW, new System.Drawing.Point(0, 0), 1);
            SetupButton(this.buttonN, "buttonN", "N", Properties.Resources.FadeN, new System.Drawing.Point(41, 0), 2);
            SetupButton(this.buttonNE, "buttonNE", "NE", Properties.Resources.FadeNE, new System.Drawing.Point(82, 0), 3);
            SetupButton(this.buttonW, "buttonW", "W", Properties.Resources.FadeW, new System.Drawing.Point(0, 41), 4);
            SetupButton(this.buttonE, "buttonE", "E", Properties.Resources.FadeE, new System.Drawing.Point(82, 41), 5);
            SetupButton(this.buttonSW, "buttonSW", "SW", Properties.Resources.FadeSW, new System.Drawing.Point(0, 82), 6);
            SetupButton(this.buttonS, "buttonS", "S", Properties.Resources.FadeS, new System.Drawing.Point(41, 82), 7);
            SetupButton(this.buttonSE, "buttonSE", "SE", Properties.Resources.FadeSE, new System.Drawing.Point(82, 82), 8);
            // 
            // FadeDirectionTypeEditorControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel);
            this.Name = "FadeDirectionTypeEditorControl";
            this.Size = new System.Drawing.Size(123, 123);
            this.Load += new System.EventHandler(this.FadeDirectionTypeEditorControl_Load);
            this.panel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        #region Methods - Protected

        #region Methods - Public

        public FadeDirection FadeDirection
        {
            set { pFadeDirection = value; }
            get { return pFadeDirection; }
        }

        #endregion

        #endregion

        #region Methods - Private

        /// <summary>
        /// Gives one compass button the flat look of the other fade pickers.
        /// </summary>
        private void SetupButton(Button button, String name, String text, Image image, Point location, int tabIndex)
        {
            button.BackColor = Color.Transparent;
            button.FlatAppearance.BorderSize = 0;
            button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(255, 128, 0);
            button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            button.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            button.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular,
                                                  System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            button.ForeColor = System.Drawing.Color.Black;
            button.Image = image;
            button.TextImageRelation = TextImageRelation.ImageAboveText;
            button.Location = location;
            button.Name = name;
            // Three 41-pixel buttons fill the 123-pixel panel exactly, which is why
            // InitializeComponent places them at 0, 41 and 82.
            button.Size = new System.Drawing.Size(41, 41);
            button.TabIndex = tabIndex;
            button.Text = text;
            button.UseVisualStyleBackColor = false;
            // All eight buttons share one click handler that tells them apart by Name, so each
            // name must be "button" followed by a FadeDirection member name.
            button.Click += new System.EventHandler(this.button_Click);
        }

        /// <summary>
        /// Highlights the button for the current value in orange.
        /// </summary>
        private void SelectFadeDirectionButton()
        {
            // Only the current value's button is coloured; a value that is none of the eight
            // directions leaves every button transparent.
            Color color = Color.Orange;

            switch (pFadeDirection)
            {
                case FadeDirection.N:
                    buttonN.BackColor = color;
                    break;
                case FadeDirection.NE:
                    buttonNE.BackColor = color;
                    break;
                case FadeDirection.E:
                    buttonE.BackColor = color;
                    break;
                case FadeDirection.SE:
                    buttonSE.BackColor = color;
                    break;
                case FadeDirection.S:
                    buttonS.BackColor = color;
                    break;
                case FadeDirection.SW:
                    buttonSW.BackColor = color;
                    break;
                case FadeDirection.W:
                    buttonW.BackColor = color;
                    break;
                case FadeDirection.NW:
                    buttonNW.BackColor = color;
                    break;
            }
        }

        private void button_Click(object sender, EventArgs e)
        {
            Control control = sender as Button;

            // The button name minus its six-character prefix "button" is the FadeDirection
            // member, e.g. "buttonNE" gives NE.
            pFadeDirection =
                (FadeDirection) Enum.Parse(typeof (FadeDirection), control.Name.Substring(6));
            // pFadeDirection is already set when the drop-down closes.
            pEditorService.CloseDropDown();
        }

        #endregion

        #endregion

        #region Events

        #region Events - Private

        private void FadeDirectionTypeEditorControl_Load(object sender, EventArgs e)
        {
            // Centres the panel in the control. For a 150-wide control at Left 0, left = (150 -
            // 123) / 2 = 13; a control narrower than the panel gives a negative offset, which is
            // raised to 0 below.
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

        public FadeDirectionTypeEditorControl(IWindowsFormsEditorService editorService,
                                              FadeDirection fadeDirection)
        {
            InitializeComponent();
            pFadeDirection = fadeDirection;
            pEditorService = editorService;
            // Must run after InitializeComponent, because SetupButton makes every button
            // transparent and would paint over an earlier highlight.
            SelectFadeDirectionButton();
        }

        #endregion
    }
}
