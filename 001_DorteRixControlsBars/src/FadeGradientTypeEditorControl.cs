/*
 * Drop-down picker for a BackgroundFadeGradient value, with one flat button per value stacked in a
 * panel. The constructor builds the controls, stores the starting value and the editor service,
 * and highlights the button for that value. A click parses the chosen value from the clicked
 * button's name, stores it in BackgroundFadeGradient and closes the drop-down. On load, the panel
 * is centred within the control.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars {
	internal class FadeGradientTypeEditorControl : System.Windows.Forms.UserControl {
		private BackgroundFadeGradient pBackgroundFadeGradient;
		private IWindowsFormsEditorService pEditorService;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panel;
		private System.Windows.Forms.Button buttonSheer;
		private System.Windows.Forms.Button buttonVerySteep;
		private System.Windows.Forms.Button buttonSteep;
		private System.Windows.Forms.Button buttonNormal;
		private System.Windows.Forms.Button buttonGentle;
		private System.Windows.Forms.Button buttonVeryGentle;
		private System.Windows.Forms.Button buttonFlat;

		#region Public Methods

		public BackgroundFadeGradient BackgroundFadeGradient {
			get { return pBackgroundFadeGradient; }
			set { pBackgroundFadeGradient = value; }
		}

		#endregion

		#region Constructors

		public FadeGradientTypeEditorControl(IWindowsFormsEditorService editorService, BackgroundFadeGradient backgroundFadeGradient) {
			InitializeComponent();
			pBackgroundFadeGradient = backgroundFadeGradient;
			pEditorService = editorService;
			SelectFadeGradientButton();
		}

		#endregion

		/// <summary>
		/// Only the matching button turns orange; a value outside these seven cases leaves every
		/// button with its transparent background.
		/// </summary>
		private void SelectFadeGradientButton() {
			Color backgroundColor = Color.Orange;
			switch (pBackgroundFadeGradient) {
			case BackgroundFadeGradient.Flat:
				buttonFlat.BackColor = backgroundColor;
				break;
			case BackgroundFadeGradient.VeryGentle:
				buttonVeryGentle.BackColor = backgroundColor;
				break;
			case BackgroundFadeGradient.Gentle:
				buttonGentle.BackColor = backgroundColor;
				break;
			case BackgroundFadeGradient.Normal:
				buttonNormal.BackColor = backgroundColor;
				break;
			case BackgroundFadeGradient.Steep:
				buttonSteep.BackColor = backgroundColor;
				break;
			case BackgroundFadeGradient.VerySteep:
				buttonVerySteep.BackColor = backgroundColor;
				break;
			case BackgroundFadeGradient.Sheer:
				buttonSheer.BackColor = backgroundColor;
				break;
			}
		}

		private void button_Click(object sender, System.EventArgs e) {
			Control senderControl = sender as Button;
			// Button names are "button" plus the enum member, so Substring(6) turns
			// "buttonVerySteep" into "VerySteep". A renamed button whose suffix matches no member
			// makes Enum.Parse throw.
			pBackgroundFadeGradient = (BackgroundFadeGradient)Enum.Parse(typeof(BackgroundFadeGradient), senderControl.Name.Substring(6));
			pEditorService.CloseDropDown();
		}

		private void FadeGradientTypeEditorControl_Load(object sender, System.EventArgs e) {
			// With a control width of 66 and a panel width of 64, the panel's left becomes Left +
			// 1; negative results are clamped to 0.
			int left = Left + (Width - panel.Width) / 2;
			int top = Top + (Height - panel.Height) / 2;
			if (left < 0) {
				left = 0;
			}
			if (top < 0) {
				top = 0;
			}
			panel.Left = left;
			panel.Top = top;
		}

		protected override void Dispose(bool disposing) {
			try {
				if (disposing) {
					if (components != null) {
						components.Dispose();
					}
				}
				base.Dispose(disposing);
			} catch (Exception ex) {
				ExceptionHandler.Process(ex);
			}
		}
		/// <summary>
		/// Builds seven 61×30 buttons stacked at 30-pixel steps from y=2 to y=182 inside a 64×213
		/// panel, each wired to button_Click.
		/// </summary>
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DorteRix.Controls.Bars.FadeGradientTypeEditorControl));
			this.panel = new System.Windows.Forms.Panel();
			this.buttonSheer = new System.Windows.Forms.Button();
			this.buttonVerySteep = new System.Windows.Forms.Button();
			this.buttonSteep = new System.Windows.Forms.Button();
			this.buttonNormal = new System.Windows.Forms.Button();
			this.buttonGentle = new System.Windows.Forms.Button();
			this.buttonVeryGentle = new System.Windows.Forms.Button();
			this.buttonFlat = new System.Windows.Forms.Button();
			this.panel.SuspendLayout();
			this.SuspendLayout();
			// panel
			this.panel.Controls.Add(this.buttonSheer);
			this.panel.Controls.Add(this.buttonVerySteep);
			this.panel.Controls.Add(this.buttonSteep);
			this.panel.Controls.Add(this.buttonNormal);
			this.panel.Controls.Add(this.buttonGentle);
			this.panel.Controls.Add(this.buttonVeryGentle);
			this.panel.Controls.Add(this.buttonFlat);
			this.panel.Location = new System.Drawing.Point(1, 2);
			this.panel.Name = "panel";
			this.panel.Size = new System.Drawing.Size(64, 213);
			this.panel.TabIndex = 0;
			// buttonSheer
			this.buttonSheer.BackColor = System.Drawing.Color.Transparent;
			this.buttonSheer.FlatAppearance.BorderSize = 0;
			this.buttonSheer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
			this.buttonSheer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.buttonSheer.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.buttonSheer.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonSheer.ForeColor = System.Drawing.Color.Black;
			this.buttonSheer.Image = ((System.Drawing.Image)(resources.GetObject("buttonSheer.Image")));
			this.buttonSheer.Location = new System.Drawing.Point(2, 182);
			this.buttonSheer.Name = "buttonSheer";
			this.buttonSheer.Size = new System.Drawing.Size(61, 30);
			this.buttonSheer.TabIndex = 6;
			this.buttonSheer.Text = "Sheer";
			this.buttonSheer.UseVisualStyleBackColor = false;
			this.buttonSheer.Click += new System.EventHandler(this.button_Click);
			// buttonVerySteep
			this.buttonVerySteep.BackColor = System.Drawing.Color.Transparent;
			this.buttonVerySteep.FlatAppearance.BorderSize = 0;
			this.buttonVerySteep.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
			this.buttonVerySteep.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.buttonVerySteep.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.buttonVerySteep.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonVerySteep.ForeColor = System.Drawing.Color.Black;
			this.buttonVerySteep.Image = ((System.Drawing.Image)(resources.GetObject("buttonVerySteep.Image")));
			this.buttonVerySteep.Location = new System.Drawing.Point(2, 152);
			this.buttonVerySteep.Name = "buttonVerySteep";
			this.buttonVerySteep.Size = new System.Drawing.Size(61, 30);
			this.buttonVerySteep.TabIndex = 5;
			this.buttonVerySteep.Text = "VerySteep";
			this.buttonVerySteep.UseVisualStyleBackColor = false;
			this.buttonVerySteep.Click += new System.EventHandler(this.button_Click);
			// buttonSteep
			this.buttonSteep.BackColor = System.Drawing.Color.Transparent;
			this.buttonSteep.FlatAppearance.BorderSize = 0;
			this.buttonSteep.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
			this.buttonSteep.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.buttonSteep.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.buttonSteep.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonSteep.Image = ((System.Drawing.Image)(resources.GetObject("buttonSteep.Image")));
			this.buttonSteep.Location = new System.Drawing.Point(2, 122);
			this.buttonSteep.Name = "buttonSteep";
			this.buttonSteep.Size = new System.Drawing.Size(61, 30);
			this.buttonSteep.TabIndex = 4;
			this.buttonSteep.Text = "Steep";
			this.buttonSteep.UseVisualStyleBackColor = false;
			this.buttonSteep.Click += new System.EventHandler(this.button_Click);
			// buttonNormal
			this.buttonNormal.BackColor = System.Drawing.Color.Transparent;
			this.buttonNormal.FlatAppearance.BorderSize = 0;
			this.buttonNormal.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
			this.buttonNormal.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.buttonNormal.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.buttonNormal.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonNormal.Image = ((System.Drawing.Image)(resources.GetObject("buttonNormal.Image")));
			this.buttonNormal.Location = new System.Drawing.Point(2, 92);
			this.buttonNormal.Name = "buttonNormal";
			this.buttonNormal.Size = new System.Drawing.Size(61, 30);
			this.buttonNormal.TabIndex = 3;
			this.buttonNormal.Text = "Normal";
			this.buttonNormal.UseVisualStyleBackColor = false;
			this.buttonNormal.Click += new System.EventHandler(this.button_Click);
			// buttonGentle
			this.buttonGentle.BackColor = System.Drawing.Color.Transparent;
			this.buttonGentle.FlatAppearance.BorderSize = 0;
			this.buttonGentle.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
			this.buttonGentle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.buttonGentle.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.buttonGentle.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonGentle.Image = ((System.Drawing.Image)(resources.GetObject("buttonGentle.Image")));
			this.buttonGentle.Location = new System.Drawing.Point(2, 62);
			this.buttonGentle.Name = "buttonGentle";
			this.buttonGentle.Size = new System.Drawing.Size(61, 30);
			this.buttonGentle.TabIndex = 2;
			this.buttonGentle.Text = "Gentle";
			this.buttonGentle.UseVisualStyleBackColor = false;
			this.buttonGentle.Click += new System.EventHandler(this.button_Click);
			this.buttonVeryGentle.BackColor = System.Drawing.Color.Transparent;
			this.buttonVeryGentle.FlatAppearance.BorderSize = 0;
			this.buttonVeryGentle.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
			this.buttonVeryGentle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.buttonVeryGentle.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.buttonVeryGentle.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonVeryGentle.Image = ((System.Drawing.Image)(resources.GetObject("buttonVeryGentle.Image")));
			this.buttonVeryGentle.Location = new System.Drawing.Point(2, 32);
			this.buttonVeryGentle.Name = "buttonVeryGentle";
			this.buttonVeryGentle.Size = new System.Drawing.Size(61, 30);
			this.buttonVeryGentle.TabIndex = 1;
			this.buttonVeryGentle.Text = "VeryGentle";
			this.buttonVeryGentle.UseVisualStyleBackColor = false;
			this.buttonVeryGentle.Click += new System.EventHandler(this.button_Click);
			// buttonFlat
			this.buttonFlat.BackColor = System.Drawing.Color.Transparent;
			this.buttonFlat.FlatAppearance.BorderSize = 0;
			this.buttonFlat.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
			this.buttonFlat.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.buttonFlat.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.buttonFlat.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonFlat.Image = ((System.Drawing.Image)(resources.GetObject("buttonFlat.Image")));
			this.buttonFlat.Location = new System.Drawing.Point(2, 2);
			this.buttonFlat.Name = "buttonFlat";
			this.buttonFlat.Size = new System.Drawing.Size(61, 30);
			this.buttonFlat.TabIndex = 0;
			this.buttonFlat.Text = "Flat";
			this.buttonFlat.UseVisualStyleBackColor = false;
			this.buttonFlat.Click += new System.EventHandler(this.button_Click);
			// FadeGradientTypeEditorControl
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel);
			this.Name = "FadeGradientTypeEditorControl";
			this.Size = new System.Drawing.Size(66, 216);
			this.Load += new System.EventHandler(this.FadeGradientTypeEditorControl_Load);
			this.panel.ResumeLayout(false);
			this.ResumeLayout(false);
		}
	}

}
