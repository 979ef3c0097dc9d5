/*
 * Lets a user pick one of a fixed set of named looks for a CollapsingGroupPanel, try it on a
 * sample panel, and set collapse and image-layout options before writing them to the real panel.
 * The constructor takes the target panel, lists the style names parsed from the styles strings,
 * fills the option boxes with enum values and copies the target's options into them. Their change
 * handlers push each value to the preview. Picking a style writes its key=value entries to the
 * preview and briefly flashes any image-layout box it changed. Only the OK handler touches the
 * target, inside a designer transaction when a designer host is found.
 */
namespace DorteRix.Controls.Bars {
    using System;
    using System.Windows.Forms;
    using System.Drawing;
    using System.ComponentModel.Design;
    using System.ComponentModel;

    /// <summary>
    /// Holds two copies of the panel state. collapsingGroupPanelPreview receives every change while
    /// the dialog is open. pPanel, the panel passed to the constructor, is written only by
    /// ApplyCurrentStyle, which runs from the OK button. The option controls are the bridge between
    /// them: each change handler copies a control's value to the preview, and ApplyCurrentStyle
    /// later copies the same control values to pPanel. The change indicator fields and the timer
    /// form a small animation that tints the image-layout combo boxes red and fades them back after
    /// a style selection alters them.
    /// </summary>
    internal class CollapsingGroupPanelStyleGalleryDialog : Form {
        #region Private constants

        /// <summary>
        /// Number of fade steps for the change indicator. The Tick handler stops the timer once its
        /// counter exceeds this value, so a full flash runs 21 ticks (counts 0 through 20). At the
        /// 50 ms timer interval set in InitializeComponent, that is about 1.05 seconds.
        /// </summary>
        private const int CHANGE_INDICATOR_TICKS = 20;

        #endregion

        #region Form designer fields

        /// <summary>
        /// Container that owns the components created with it. timerOptionsChangeIndicator is
        /// constructed with this container, so Dispose releases the timer through it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Thin coloured strip, 8 pixels high and docked to the bottom at y=426, just above panel2
        /// (y=434) and the button bar panel1 (y=442). Together these three fill the bottom 58
        /// pixels of the 484-pixel client area.
        /// </summary>
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.GroupBox groupBox2;
        /// <summary>
        /// Shows one style name per entry of styles, added in array order by FillStylesList.
        /// ApplyCurrentStyle depends on that order, because it uses SelectedIndex directly as an
        /// index into styles. It starts with no selection, so the preview shows its
        /// InitializeComponent look until the user picks a style.
        /// </summary>
        private System.Windows.Forms.ListBox listBoxStyles;
        private System.Windows.Forms.Panel panel1;
        /// <summary>
        /// Carries DialogResult.Cancel and is the form's CancelButton. It has no Click handler, so
        /// leaving through it writes nothing to pPanel. Any changes made in the dialog stay on the
        /// preview only.
        /// </summary>
        private DorteRix.Controls.Bars.CommandButton buttonCancel;
        /// <summary>
        /// Carries DialogResult.OK and is the form's AcceptButton. Its Click handler is the only
        /// path that writes to the target panel.
        /// </summary>
        private DorteRix.Controls.Bars.CommandButton buttonOk;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.GroupBox groupBox1;
        /// <summary>
        /// Holds boxed CollapseMode values from PopulateControls. Its SelectedIndexChanged handler
        /// unboxes SelectedItem straight to CollapseMode, so every item added to it must be of that
        /// type.
        /// </summary>
        private System.Windows.Forms.ComboBox comboBoxCollapseMode;
        private System.Windows.Forms.Label label2;
        /// <summary>
        /// Holds boxed CollapseDirection values from PopulateControls. Its handler and
        /// ApplyCurrentStyle both read SelectedItem as that enum.
        /// </summary>
        private System.Windows.Forms.ComboBox comboBoxCollapseDirection;
        private System.Windows.Forms.Label label1;
        /// <summary>
        /// Mirrors the target's ShowFooterWhenCollapsed. CheckedChanged only fires when the value
        /// actually changes, so the preview is updated only when the target's value differs from
        /// the box's starting unchecked state.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxShowFooterWhenCollapsed;
        /// <summary>
        /// Holds the same CollapsingGroupPanelImageLayout values as the header box. A style
        /// selection can change it programmatically, which sets pIndicateFooterImageLayoutChanged
        /// and makes it flash.
        /// </summary>
        private System.Windows.Forms.ComboBox comboBoxFooterImageLayout;
        private System.Windows.Forms.Label label4;
        /// <summary>
        /// Holds CollapsingGroupPanelImageLayout values. When a chosen style changes the preview's
        /// HeaderImageLayout, the selection handler moves this box to match and flags it for the
        /// red flash.
        /// </summary>
        private System.Windows.Forms.ComboBox comboBoxHeaderImageLayout;
        private System.Windows.Forms.Label label3;
        /// <summary>
        /// Mirrors the target's Animate setting. As with the footer check box, setting Checked to
        /// its current value raises no event, so the preview is only updated on a real change.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxAnimate;
        /// <summary>
        /// Drives the fade of the change indicator at a 50 ms interval. It is switched on or off
        /// only by the style selection handler and switched off by its own Tick handler once the
        /// fade is done.
        /// </summary>
        private System.Windows.Forms.Timer timerOptionsChangeIndicator;
        /// <summary>
        /// Sample panel that takes every style and option change while the dialog is open. Its
        /// starting look, texts and images come from InitializeComponent and the form's resources,
        /// not from the target panel.
        /// </summary>
        private CollapsingGroupPanel collapsingGroupPanelPreview;

        #endregion



        #region Protected overridden methods

        /// <summary>
        /// Disposes the component container only when called from Dispose() rather than a
        /// finalizer. components is null only if InitializeComponent has not yet assigned it.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                // Releases the timer, which was registered with this container when it was
                // constructed.
                components.Dispose();
            }
            // Always runs, whether or not components was disposed, so the form releases its own
            // handle and child controls.
            base.Dispose(disposing);
        }

        #endregion

        #region Form designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CollapsingGroupPanelStyleGalleryDialog));
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.listBoxStyles = new System.Windows.Forms.ListBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.buttonCancel = new DorteRix.Controls.Bars.CommandButton();
            this.buttonOk = new DorteRix.Controls.Bars.CommandButton();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.collapsingGroupPanelPreview = new DorteRix.Controls.Bars.CollapsingGroupPanel();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.checkBoxAnimate = new System.Windows.Forms.CheckBox();
            this.checkBoxShowFooterWhenCollapsed = new System.Windows.Forms.CheckBox();
            this.comboBoxFooterImageLayout = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.comboBoxHeaderImageLayout = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.comboBoxCollapseMode = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.comboBoxCollapseDirection = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.timerOptionsChangeIndicator = new System.Windows.Forms.Timer(this.components);
            this.groupBox2.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.buttonCancel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.buttonOk)).BeginInit();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.collapsingGroupPanelPreview)).BeginInit();
            this.groupBox4.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.Yellow;
            this.panel3.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel3.Location = new System.Drawing.Point(0, 426);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(515, 8);
            this.panel3.TabIndex = 10;
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(81)))), ((int)(((byte)(131)))), ((int)(((byte)(171)))));
            this.panel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel2.Location = new System.Drawing.Point(0, 434);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(515, 8);
            this.panel2.TabIndex = 9;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.listBoxStyles);
            this.groupBox2.Location = new System.Drawing.Point(5, 2);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(184, 415);
            this.groupBox2.TabIndex = 7;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Styles";
            // 
            // listBoxStyles
            // 
            this.listBoxStyles.FormattingEnabled = true;
            this.listBoxStyles.IntegralHeight = false;
            this.listBoxStyles.Location = new System.Drawing.Point(7, 20);
            this.listBoxStyles.Name = "listBoxStyles";
            this.listBoxStyles.Size = new System.Drawing.Size(169, 386);
            this.listBoxStyles.TabIndex = 0;
            this.listBoxStyles.SelectedIndexChanged += new System.EventHandler(this.listBoxStyles_SelectedIndexChanged);
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.Color.Silver;
            this.panel1.Controls.Add(this.buttonCancel);
            this.panel1.Controls.Add(this.buttonOk);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 442);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(515, 42);
            this.panel1.TabIndex = 8;
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.AutomaticSize = false;
            this.buttonCancel.BackColor = System.Drawing.Color.SteelBlue;
            this.buttonCancel.ButtonStyle = DorteRix.Controls.Bars.ButtonStyle.Vista;
            this.buttonCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.ForeColor = System.Drawing.Color.White;
            this.buttonCancel.HotTrackBackColor = System.Drawing.Color.LightSteelBlue;
            this.buttonCancel.Location = new System.Drawing.Point(418, 6);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(85, 31);
            this.buttonCancel.TabIndex = 1;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay;
            // 
            // buttonOk
            // 
            this.buttonOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOk.AutomaticSize = false;
            this.buttonOk.BackColor = System.Drawing.Color.SteelBlue;
            this.buttonOk.ButtonStyle = DorteRix.Controls.Bars.ButtonStyle.Vista;
            this.buttonOk.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOk.ForeColor = System.Drawing.Color.White;
            this.buttonOk.HotTrackBackColor = System.Drawing.Color.LightSteelBlue;
            this.buttonOk.Location = new System.Drawing.Point(323, 7);
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.Size = new System.Drawing.Size(85, 31);
            this.buttonOk.TabIndex = 0;
            this.buttonOk.Text = "Ok";
            this.buttonOk.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay;
            this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.collapsingGroupPanelPreview);
            this.groupBox1.Location = new System.Drawing.Point(195, 179);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(312, 238);
            this.groupBox1.TabIndex = 12;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Preview";
            // 
            // collapsingGroupPanelPreview
            // 
            this.collapsingGroupPanelPreview.BackColor = System.Drawing.Color.Transparent;
            this.collapsingGroupPanelPreview.BodyBorderPen = new PenDefinition(System.Drawing.Color.Blue, 255);
            this.collapsingGroupPanelPreview.BodyBrush = new BrushDefinition(BrushStyle.Solid, System.Drawing.Color.White, 255, Color.Empty, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
            this.collapsingGroupPanelPreview.BorderPen = new PenDefinition(System.Drawing.Color.Black, 255);
            this.collapsingGroupPanelPreview.ExpandedHeight = 215;
            this.collapsingGroupPanelPreview.ExpandedWidth = 293;
            this.collapsingGroupPanelPreview.FooterBorderPen = new PenDefinition(System.Drawing.Color.Black, 255);
            this.collapsingGroupPanelPreview.FooterBrush = new BrushDefinition(BrushStyle.Linear, System.Drawing.Color.Yellow, 255, System.Drawing.Color.FromArgb(255, 255, 192), 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
            this.collapsingGroupPanelPreview.FooterImage = ((Image)(resources.GetObject("collapsingGroupPanelPreview.FooterImage")));
            this.collapsingGroupPanelPreview.FooterLineBrush = new BrushDefinition(BrushStyle.Solid, System.Drawing.Color.Silver, 255, Color.Empty, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
            this.collapsingGroupPanelPreview.FooterLineHeight = 4;
            this.collapsingGroupPanelPreview.FooterText = "Footer text";
            this.collapsingGroupPanelPreview.FooterTextCollapsed = "Collapsed footer text";
            this.collapsingGroupPanelPreview.HeaderBorderPen = new PenDefinition(System.Drawing.Color.Black, 255);
            this.collapsingGroupPanelPreview.HeaderBorderWidth = 1;
            this.collapsingGroupPanelPreview.HeaderBrush = new BrushDefinition(BrushStyle.Vista, System.Drawing.Color.DeepSkyBlue, 255, System.Drawing.Color.White, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
            this.collapsingGroupPanelPreview.HeaderImage = ((Image)(resources.GetObject("collapsingGroupPanelPreview.HeaderImage")));
            this.collapsingGroupPanelPreview.HeaderLineBrush = new BrushDefinition(BrushStyle.Solid, System.Drawing.Color.White, 255, Color.Empty, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
            this.collapsingGroupPanelPreview.HeaderText = "Header text";
            this.collapsingGroupPanelPreview.Location = new System.Drawing.Point(9, 13);
            this.collapsingGroupPanelPreview.Name = "collapsingGroupPanelPreview";
            this.collapsingGroupPanelPreview.Size = new System.Drawing.Size(293, 215);
            this.collapsingGroupPanelPreview.TabIndex = 0;
            this.collapsingGroupPanelPreview.Watermark = ((Image)(resources.GetObject("collapsingGroupPanelPreview.Watermark")));
            this.collapsingGroupPanelPreview.WatermarkBounds = new System.Drawing.Rectangle(179, 65, 104, 104);
            // 
            // groupBox4
            // 
            this.groupBox4.BackgroundImage = ((Image)(resources.GetObject("groupBox4.BackgroundImage")));
            this.groupBox4.BackgroundImageLayout = ImageLayout.Stretch;
            this.groupBox4.Controls.Add(this.checkBoxAnimate);
            this.groupBox4.Controls.Add(this.checkBoxShowFooterWhenCollapsed);
            this.groupBox4.Controls.Add(this.comboBoxFooterImageLayout);
            this.groupBox4.Controls.Add(this.label4);
            this.groupBox4.Controls.Add(this.comboBoxHeaderImageLayout);
            this.groupBox4.Controls.Add(this.label3);
            this.groupBox4.Controls.Add(this.comboBoxCollapseMode);
            this.groupBox4.Controls.Add(this.label2);
            this.groupBox4.Controls.Add(this.comboBoxCollapseDirection);
            this.groupBox4.Controls.Add(this.label1);
            this.groupBox4.Location = new System.Drawing.Point(195, 4);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(312, 169);
            this.groupBox4.TabIndex = 11;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "Options";
            // 
            // checkBoxAnimate
            // 
            this.checkBoxAnimate.AutoSize = true;
            this.checkBoxAnimate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.checkBoxAnimate.Location = new System.Drawing.Point(97, 120);
            this.checkBoxAnimate.Name = "checkBoxAnimate";
            this.checkBoxAnimate.Size = new System.Drawing.Size(67, 17);
            this.checkBoxAnimate.TabIndex = 9;
            this.checkBoxAnimate.Text = "Animate:";
            this.checkBoxAnimate.UseVisualStyleBackColor = true;
            this.checkBoxAnimate.CheckedChanged += new System.EventHandler(this.checkBoxAnimate_CheckedChanged);
            // 
            // checkBoxShowFooterWhenCollapsed
            // 
            this.checkBoxShowFooterWhenCollapsed.AutoSize = true;
            this.checkBoxShowFooterWhenCollapsed.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.checkBoxShowFooterWhenCollapsed.Location = new System.Drawing.Point(1, 142);
            this.checkBoxShowFooterWhenCollapsed.Name = "checkBoxShowFooterWhenCollapsed";
            this.checkBoxShowFooterWhenCollapsed.Size = new System.Drawing.Size(163, 17);
            this.checkBoxShowFooterWhenCollapsed.TabIndex = 8;
            this.checkBoxShowFooterWhenCollapsed.Text = "Show footer when collapsed:";
            this.checkBoxShowFooterWhenCollapsed.UseVisualStyleBackColor = true;
            this.checkBoxShowFooterWhenCollapsed.CheckedChanged += new System.EventHandler(this.checkBoxShowFooterWhenCollapsed_CheckedChanged);
            // 
            // comboBoxFooterImageLayout
            // 
            this.comboBoxFooterImageLayout.FormattingEnabled = true;
            this.comboBoxFooterImageLayout.Location = new System.Drawing.Point(151, 94);
            this.comboBoxFooterImageLayout.Name = "comboBoxFooterImageLayout";
            this.comboBoxFooterImageLayout.Size = new System.Drawing.Size(145, 21);
            this.comboBoxFooterImageLayout.TabIndex = 7;
            this.comboBoxFooterImageLayout.SelectedIndexChanged += new System.EventHandler(this.comboBoxFooterImageLayout_SelectedIndexChanged);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.BackColor = System.Drawing.Color.Transparent;
            this.label4.Location = new System.Drawing.Point(30, 98);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(119, 13);
            this.label4.TabIndex = 6;
            this.label4.Text = "Footer image alignment:";
            // 
            // comboBoxHeaderImageLayout
            // 
            this.comboBoxHeaderImageLayout.FormattingEnabled = true;
            this.comboBoxHeaderImageLayout.Location = new System.Drawing.Point(151, 68);
            this.comboBoxHeaderImageLayout.Name = "comboBoxHeaderImageLayout";
            this.comboBoxHeaderImageLayout.Size = new System.Drawing.Size(145, 21);
            this.comboBoxHeaderImageLayout.TabIndex = 5;
            this.comboBoxHeaderImageLayout.SelectedIndexChanged += new System.EventHandler(this.comboBoxHeaderImageLayout_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.BackColor = System.Drawing.Color.Transparent;
            this.label3.Location = new System.Drawing.Point(25, 72);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(124, 13);
            this.label3.TabIndex = 4;
            this.label3.Text = "Header image alignment:";
            // 
            // comboBoxCollapseMode
            // 
            this.comboBoxCollapseMode.FormattingEnabled = true;
            this.comboBoxCollapseMode.Location = new System.Drawing.Point(151, 42);
            this.comboBoxCollapseMode.Name = "comboBoxCollapseMode";
            this.comboBoxCollapseMode.Size = new System.Drawing.Size(145, 21);
            this.comboBoxCollapseMode.TabIndex = 3;
            this.comboBoxCollapseMode.SelectedIndexChanged += new System.EventHandler(this.comboBoxCollapseMode_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.BackColor = System.Drawing.Color.Transparent;
            this.label2.Location = new System.Drawing.Point(70, 46);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(79, 13);
            this.label2.TabIndex = 2;
            this.label2.Text = "Collapse mode:";
            // 
            // comboBoxCollapseDirection
            // 
            this.comboBoxCollapseDirection.FormattingEnabled = true;
            this.comboBoxCollapseDirection.Location = new System.Drawing.Point(150, 16);
            this.comboBoxCollapseDirection.Name = "comboBoxCollapseDirection";
            this.comboBoxCollapseDirection.Size = new System.Drawing.Size(145, 21);
            this.comboBoxCollapseDirection.TabIndex = 1;
            this.comboBoxCollapseDirection.SelectedIndexChanged += new System.EventHandler(this.comboBoxCollapseDirection_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.BackColor = System.Drawing.Color.Transparent;
            this.label1.Location = new System.Drawing.Point(56, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(93, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Collapse direction:";
            // 
            // timerOptionsChangeIndicator
            // 
            this.timerOptionsChangeIndicator.Interval = 50;
            this.timerOptionsChangeIndicator.Tick += new System.EventHandler(this.timerOptionsChangeIndicator_Tick);
            // 
            // CollapsingGroupPanelStyleGalleryDialog
            // 
            this.AcceptButton = this.buttonOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(515, 484);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CollapsingGroupPanelStyleGalleryDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "CollapsingGroupPanel style gallery";
            this.groupBox2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.buttonCancel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.buttonOk)).EndInit();
            this.groupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.collapsingGroupPanelPreview)).EndInit();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        #region Style definitions

        /// <summary>
        /// Each string describes one style as ';'-separated key=value entries. The first entry must
        /// be name=..., which supplies the list text and the lookup key for FindStyle. The
        /// remaining keys are property names or dotted property paths such as HeaderBrush.Color,
        /// passed unchanged to PropertyUtilities together with the text after '='. In each string,
        /// the thirteen keys from HeaderForeColor through HeaderImageLayout come before the first
        /// pen or brush key. That order decides which entries SetStyle writes through the
        /// design-time path. The array order is also the list order.
        /// </summary>
        public string[] styles = {
"name=Standard blue;HeaderForeColor=White;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=LightSkyBlue;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=DodgerBlue;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=255,255,192;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=Yellow;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Standard green;HeaderForeColor=White;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=DarkSeaGreen;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=SeaGreen;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=255,255,192;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=Yellow;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Standard red;HeaderForeColor=White;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=255,192,192;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=Coral;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=255,255,192;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=Yellow;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Standard gray;HeaderForeColor=White;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=Silver;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=DimGray;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=255,255,192;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=Yellow;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Vista blue;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=4;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=SteelBlue;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Vista;HeaderBrush.Color=DeepSkyBlue;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=White;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=Silver;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Linear;FooterBrush.Color=LightSkyBlue;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=White;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=E;FooterBrush.HotColor=255,192,192;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=White;FooterBrush.HotFadeColorOpacity=255",

"name=Vista green;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=4;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=SteelBlue;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Vista;HeaderBrush.Color=SeaGreen;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=White;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=Silver;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Linear;FooterBrush.Color=SeaGreen;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=White;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=E;FooterBrush.HotColor=255,192,192;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=White;FooterBrush.HotFadeColorOpacity=255",

"name=Vista red;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=4;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=SteelBlue;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Vista;HeaderBrush.Color=Salmon;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=White;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=Silver;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Linear;FooterBrush.Color=Salmon;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=White;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=E;FooterBrush.HotColor=255,192,192;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=White;FooterBrush.HotFadeColorOpacity=255",

"name=Vista gray;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=4;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=SteelBlue;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Vista;HeaderBrush.Color=Gray;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=White;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=Silver;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Linear;FooterBrush.Color=Gray;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=White;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=E;FooterBrush.HotColor=255,192,192;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=White;FooterBrush.HotFadeColorOpacity=255",

"name=Modern blue;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=1;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=SteelBlue;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Modern;HeaderBrush.Color=DeepSkyBlue;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=White;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=SteelBlue;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Exterior;FooterBrush.Color=White;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=DeepSkyBlue;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=White;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=255,192,192;FooterBrush.HotFadeColorOpacity=255",

"name=Modern green;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=1;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=SteelBlue;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Modern;HeaderBrush.Color=SeaGreen;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=White;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=SteelBlue;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Exterior;FooterBrush.Color=White;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=SeaGreen;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=White;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=255,192,192;FooterBrush.HotFadeColorOpacity=255",

"name=Modern red;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=1;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=SteelBlue;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Modern;HeaderBrush.Color=Salmon;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=White;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=SteelBlue;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Exterior;FooterBrush.Color=White;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=Salmon;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=White;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=255,192,192;FooterBrush.HotFadeColorOpacity=255",

"name=Modern gray;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=1;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=SteelBlue;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Modern;HeaderBrush.Color=Gray;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=White;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=SteelBlue;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Exterior;FooterBrush.Color=White;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=Gray;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=White;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=255,192,192;FooterBrush.HotFadeColorOpacity=255",

"name=Formal blue;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=2;HeaderBorderWidth=0;HeaderLineHeight=1;BodyBorderWidth=0;FooterLineHeight=1;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=Gray;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=DeepSkyBlue;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=Gray;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Linear;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=192,255,255;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=E;BodyBrush.HotColor=White;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=255,192,192;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=Gray;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Linear;FooterBrush.Color=Cyan;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=224,224,224;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=255,192,192;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=224,224,224;FooterBrush.HotFadeColorOpacity=255",

"name=Formal green;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=2;HeaderBorderWidth=0;HeaderLineHeight=1;BodyBorderWidth=0;FooterLineHeight=1;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=Gray;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=SeaGreen;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=Gray;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Linear;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=200,255,200;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=E;BodyBrush.HotColor=White;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=255,192,192;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=Gray;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Linear;FooterBrush.Color=SeaGreen;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=200,255,200;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=255,192,192;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=224,224,224;FooterBrush.HotFadeColorOpacity=255",

"name=Formal red;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=2;HeaderBorderWidth=0;HeaderLineHeight=1;BodyBorderWidth=0;FooterLineHeight=1;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=Gray;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=Salmon;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=Gray;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Linear;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=255,200,200;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=E;BodyBrush.HotColor=White;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=255,192,192;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=Gray;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Linear;FooterBrush.Color=Salmon;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=255,200,200;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=255,192,192;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=224,224,224;FooterBrush.HotFadeColorOpacity=255",

"name=Formal gray;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=2;HeaderBorderWidth=0;HeaderLineHeight=1;BodyBorderWidth=0;FooterLineHeight=1;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=Gray;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=Gray;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=Gray;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Linear;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=Gainsboro;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=E;BodyBrush.HotColor=White;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=255,192,192;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=Gray;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Linear;FooterBrush.Color=Gray;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=Gainsboro;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=255,192,192;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=224,224,224;FooterBrush.HotFadeColorOpacity=255",

"name=Outlook 2007 collapsible blue;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=SteelBlue;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Office2007;HeaderBrush.Color=214,232,255;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=214,232,255;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=E;HeaderBrush.HotColor=214,232,255;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=E;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=White;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Outlook 2007 collapsible green;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=SteelBlue;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Office2007;HeaderBrush.Color=LightGreen;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=LightGreen;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=E;HeaderBrush.HotColor=LightGreen;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=E;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=White;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Outlook 2007 collapsible red;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=SteelBlue;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Office2007;HeaderBrush.Color=255,192,192;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=255,192,192;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=E;HeaderBrush.HotColor=255,192,192;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=E;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=White;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Outlook 2007 collapsible gray;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=0;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=SteelBlue;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Office2007;HeaderBrush.Color=Silver;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=Silver;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=E;HeaderBrush.HotColor=Silver;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=White;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=E;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=White;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Outlook 2007 fixed blue;HeaderForeColor=21,66,139;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=1;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=false;BackColor=187,215,252;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=101,147,207;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Linear;HeaderBrush.Color=227,239,255;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=175,210,255;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=S;HeaderBrush.HotColor=White;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=247,192,92;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=101,147,207;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Outlook 2007 fixed green;HeaderForeColor=21,66,139;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=1;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=false;BackColor=SeaGreen;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=DarkGreen;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Linear;HeaderBrush.Color=230,255,230;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=SeaGreen;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=S;HeaderBrush.HotColor=White;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=247,192,92;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=DarkGreen;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Outlook 2007 fixed red;HeaderForeColor=21,66,139;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=1;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=false;BackColor=255,192,192;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=128,0,0;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Linear;HeaderBrush.Color=255,230,230;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=255,0,0;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=S;HeaderBrush.HotColor=White;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=247,192,92;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=128,0,0;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Outlook 2007 fixed gray;HeaderForeColor=21,66,139;FooterForeColor=Black;BorderWidth=1;HeaderBorderWidth=0;HeaderLineHeight=1;BodyBorderWidth=0;FooterLineHeight=0;FooterBorderWidth=0;ShowFooter=false;BackColor=Silver;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=DarkGray;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Linear;HeaderBrush.Color=255,230,230;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=Gray;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=S;HeaderBrush.HotColor=White;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=247,192,92;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=DarkGray;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=White;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Raised blue;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=1;FooterLineHeight=0;FooterBorderWidth=1;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=Black;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Exterior;HeaderBrush.Color=32,32,32;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=LightSkyBlue;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=S;HeaderBrush.HotColor=Gray;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=255,192,192;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=Black;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Exterior;BodyBrush.Color=Gray;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=Gainsboro;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=Silver;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=White;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=Black;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Exterior;FooterBrush.Color=Gray;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=255,255,192;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Raised green;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=1;FooterLineHeight=0;FooterBorderWidth=1;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=Black;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Exterior;HeaderBrush.Color=32,32,32;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=SeaGreen;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=S;HeaderBrush.HotColor=Gray;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=255,192,192;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=Black;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Exterior;BodyBrush.Color=Gray;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=Gainsboro;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=Silver;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=White;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=Black;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Exterior;FooterBrush.Color=Gray;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=255,255,192;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Raised red;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=1;FooterLineHeight=0;FooterBorderWidth=1;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=Black;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Exterior;HeaderBrush.Color=32,32,32;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=Salmon;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=S;HeaderBrush.HotColor=Gray;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=255,192,192;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=Black;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Exterior;BodyBrush.Color=Gray;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=Gainsboro;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=Silver;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=White;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=Black;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Exterior;FooterBrush.Color=Gray;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=255,255,192;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=Raised gray;HeaderForeColor=Black;FooterForeColor=Black;BorderWidth=0;HeaderBorderWidth=1;HeaderLineHeight=0;BodyBorderWidth=1;FooterLineHeight=0;FooterBorderWidth=1;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Left;FooterImageAlign=Left;HeaderImageLayout=Central;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=Black;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Exterior;HeaderBrush.Color=32,32,32;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=Silver;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=S;HeaderBrush.HotColor=Gray;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=255,192,192;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=Solid;HeaderLineBrush.Color=;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=N;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=Black;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Exterior;BodyBrush.Color=Gray;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=Gainsboro;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=Silver;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=White;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=Solid;FooterLineBrush.Color=;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=N;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=Black;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Exterior;FooterBrush.Color=Gray;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=255,255,192;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=S;FooterBrush.HotColor=;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=XP blue;HeaderForeColor=White;FooterForeColor=White;BorderWidth=0;HeaderBorderWidth=0;HeaderLineHeight=3;BodyBorderWidth=0;FooterLineHeight=3;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Right;FooterImageAlign=Left;HeaderImageLayout=SizeToImage;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=0,48,156;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=10,58,216;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=StreakyQuarter;HeaderLineBrush.Color=90,126,220;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=198,220,255;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=E;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=90,126,220;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=StreakyQuarter;FooterLineBrush.Color=0,50,152;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=246,149,156;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=E;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=0,48,156;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=10,58,216;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=XP green;HeaderForeColor=White;FooterForeColor=White;BorderWidth=0;HeaderBorderWidth=0;HeaderLineHeight=3;BodyBorderWidth=0;FooterLineHeight=3;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Right;FooterImageAlign=Left;HeaderImageLayout=SizeToImage;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=DarkGreen;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=10,130,10;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=StreakyQuarter;HeaderLineBrush.Color=50,150,50;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=180,255,180;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=E;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=49,149,49;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=StreakyQuarter;FooterLineBrush.Color=DarkGreen;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=246,149,156;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=E;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=DarkGreen;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=10,130,10;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=XP red;HeaderForeColor=White;FooterForeColor=White;BorderWidth=0;HeaderBorderWidth=0;HeaderLineHeight=3;BodyBorderWidth=0;FooterLineHeight=3;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Right;FooterImageAlign=Left;HeaderImageLayout=SizeToImage;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=200,0,0;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=240,20,20;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=StreakyQuarter;HeaderLineBrush.Color=255,80,80;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=255,220,220;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=E;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=220,100,100;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=StreakyQuarter;FooterLineBrush.Color=200,0,0;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=246,149,156;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=E;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=200,0,0;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=240,20,20;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255",

"name=XP gray;HeaderForeColor=White;FooterForeColor=White;BorderWidth=0;HeaderBorderWidth=0;HeaderLineHeight=3;BodyBorderWidth=0;FooterLineHeight=3;FooterBorderWidth=0;ShowFooter=true;BackColor=Transparent;HeaderImageAlign=Right;FooterImageAlign=Left;HeaderImageLayout=SizeToImage;BorderPen.Color=;BorderPen.Opacity=255;HeaderBorderPen.Color=;HeaderBorderPen.Opacity=255;HeaderBrush.BrushStyle=Solid;HeaderBrush.Color=55,55,55;HeaderBrush.ColorOpacity=255;HeaderBrush.FadeColor=;HeaderBrush.FadeColorOpacity=255;HeaderBrush.FadeDirection=N;HeaderBrush.HotColor=85,85,85;HeaderBrush.HotColorOpacity=255;HeaderBrush.HotFadeColor=;HeaderBrush.HotFadeColorOpacity=255;HeaderLineBrush.BrushStyle=StreakyQuarter;HeaderLineBrush.Color=160,160,160;HeaderLineBrush.ColorOpacity=255;HeaderLineBrush.FadeColor=240,240,240;HeaderLineBrush.FadeColorOpacity=255;HeaderLineBrush.FadeDirection=E;HeaderLineBrush.HotColor=;HeaderLineBrush.HotColorOpacity=255;HeaderLineBrush.HotFadeColor=;HeaderLineBrush.HotFadeColorOpacity=255;BodyBorderPen.Color=;BodyBorderPen.Opacity=255;BodyBrush.BrushStyle=Solid;BodyBrush.Color=120,120,120;BodyBrush.ColorOpacity=255;BodyBrush.FadeColor=;BodyBrush.FadeColorOpacity=255;BodyBrush.FadeDirection=N;BodyBrush.HotColor=;BodyBrush.HotColorOpacity=255;BodyBrush.HotFadeColor=;BodyBrush.HotFadeColorOpacity=255;FooterLineBrush.BrushStyle=StreakyQuarter;FooterLineBrush.Color=64,64,64;FooterLineBrush.ColorOpacity=255;FooterLineBrush.FadeColor=246,149,156;FooterLineBrush.FadeColorOpacity=255;FooterLineBrush.FadeDirection=E;FooterLineBrush.HotColor=;FooterLineBrush.HotColorOpacity=255;FooterLineBrush.HotFadeColor=;FooterLineBrush.HotFadeColorOpacity=255;FooterBorderPen.Color=;FooterBorderPen.Opacity=255;FooterBrush.BrushStyle=Solid;FooterBrush.Color=55,55,55;FooterBrush.ColorOpacity=255;FooterBrush.FadeColor=;FooterBrush.FadeColorOpacity=255;FooterBrush.FadeDirection=N;FooterBrush.HotColor=85,85,85;FooterBrush.HotColorOpacity=255;FooterBrush.HotFadeColor=;FooterBrush.HotFadeColorOpacity=255"};
		#endregion

        #region Constructor

        /// <summary>
        /// Order matters here. InitializeComponent creates the controls and wires their handlers
        /// before any of them are touched. The list and combo boxes are filled before
        /// InitialiseControls selects items in them, because SelectedItem can only select an item
        /// that is already present.
        /// </summary>
        public CollapsingGroupPanelStyleGalleryDialog(CollapsingGroupPanel panel) {
            // Must be set before InitialiseControls, which reads the target's current options from
            // it.
            pPanel = panel;
            InitializeComponent();
            // Only fills the list and leaves it with no selection. No style is applied to the
            // preview until the user clicks one.
            FillStylesList();
            // Fills the combo boxes with enum values. This must come before InitialiseControls,
            // which selects one of those values in each box.
            PopulateControls();
            // Selecting items and setting check boxes here raises their change handlers. Those
            // handlers copy the target's options onto the preview, so the preview starts with the
            // same collapse and image-layout settings as the target.
            InitialiseControls();
        }
        #endregion

        #region Private method FillStylesList

        /// <summary>
        /// Clears the list first, so calling this again rebuilds it rather than adding duplicates.
        /// Each string contributes exactly one item, keeping list indexes aligned with array
        /// indexes.
        /// </summary>
        private void FillStylesList() {
            listBoxStyles.Items.Clear();
            string[] styleEntries;
            string[] entryParts;
            foreach (string style in styles) {
                // Only the first entry of each style is needed here. The full split still has to
                // scan the whole string.
                styleEntries = style.Split(';');
                // The first entry must contain '='. For "name=Standard blue" this gives ["name",
                // "Standard blue"]. The key text is not checked, so any first entry with an '=' is
                // accepted as the name.
                entryParts = styleEntries[0].Split('=');
                // Adds the text between the first and second '='. An entry without '=' would make
                // this index throw, and any text after a second '=' would be lost from the name.
                listBoxStyles.Items.Add(entryParts[1]);
            }
        }

        #endregion

        #region Private method PopulateControls

        /// <summary>
        /// Adds each enum's values as boxed objects, in the order Enum.GetValues returns them
        /// (sorted by underlying value). Keeping them boxed enums lets the handlers and
        /// ApplyCurrentStyle cast SelectedItem straight back to the enum type.
        /// </summary>
        private void PopulateControls() {
            Array collapseDirections = Enum.GetValues(typeof(CollapseDirection));
            foreach (object direction in collapseDirections) {
                comboBoxCollapseDirection.Items.Add(direction);
            }
            Array collapseModes = Enum.GetValues(typeof(CollapseMode));
            foreach (object mode in collapseModes) {
                comboBoxCollapseMode.Items.Add(mode);
            }
            Array collapsingGroupPanelImageLayouts = Enum.GetValues(typeof(CollapsingGroupPanelImageLayout));
            foreach (object imageLayout in collapsingGroupPanelImageLayouts) {
                // Both image-layout boxes receive the same set of values, one pass serving both,
                // so header and footer offer identical choices.
                comboBoxHeaderImageLayout.Items.Add(imageLayout);
                comboBoxFooterImageLayout.Items.Add(imageLayout);
            }
        }
        #endregion

        #region Private method InitialiseControls

        /// <summary>
        /// Copies the target's six options into the controls. Boxed enum items compare by value, so
        /// the matching item is found even though the objects differ. Each assignment that changes
        /// a control raises that control's handler, which forwards the value to the preview. pPanel
        /// itself is only read here.
        /// </summary>
        private void InitialiseControls() {
            comboBoxCollapseDirection.SelectedItem = pPanel.CollapseDirection;
            comboBoxCollapseMode.SelectedItem = pPanel.CollapseMode;
            comboBoxHeaderImageLayout.SelectedItem = pPanel.HeaderImageLayout;
            comboBoxFooterImageLayout.SelectedItem = pPanel.FooterImageLayout;
            checkBoxAnimate.Checked = pPanel.Animate;
            checkBoxShowFooterWhenCollapsed.Checked = pPanel.ShowFooterWhenCollapsed;
        }
        #endregion

        #region Private method FindStyle

        /// <summary>
        /// Linear, case-sensitive search by name. It returns the whole style string of the first
        /// entry whose name part equals name exactly. If nothing matches, or name is null, it
        /// returns "", which SetStyle treats as having nothing to apply.
        /// </summary>
        private string FindStyle(string name) {
            string style = "";
            string[] entries;
            string[] nameParts;
            foreach (string checkStyle in styles) {
                // Splits the whole string just to reach its first entry. This is the same name
                // extraction that FillStylesList uses, so the list text and this lookup always
                // agree.
                entries = checkStyle.Split(';');
                nameParts = entries[0].Split('=');
                // Ordinal string equality. "standard blue" would not match "Standard blue". With
                // duplicate names, the first one in the array wins because of the break below.
                if (nameParts[1] == name) {
                    style = checkStyle;
                    break;
                }
            }
            // Empty when no match was found. Callers pass this straight to SetStyle, where an
            // empty string splits into a single empty entry and the loop body never runs.
            return style;
        }
        #endregion

        #region Private method SetStyle

        /// <summary>
        /// Applies the entries of one style string to panel, one entry at a time, in string order.
        /// enableUndo picks the write path: true sends entries through the design-time setter,
        /// false through the plain setter. The prefix tests can only ever switch it off. The
        /// preview handler passes false, so every entry takes the plain path. ApplyCurrentStyle
        /// passes true with panel set to pPanel.
        /// </summary>
        private void SetStyle(bool enableUndo, CollapsingGroupPanel panel, string style) {
            string[] entries = style.Split(';');
            string[] entryParts;
            // Starts at 1 to skip the name entry, which is not a property.
            for (int i = 1; i < entries.Length; i++) {
                string entry = entries[i];
                // "BorderWidth=1" gives ["BorderWidth", "1"], and "HeaderBrush.Color=255,192,192"
                // gives ["HeaderBrush.Color", "255,192,192"], because commas are not separators
                // here. An entry with no '=' would make entryParts[1] throw below, and text after
                // a second '=' would be dropped.
                entryParts = entry.Split('=');
                // The length test keeps Substring from throwing on shorter keys. Together with the
                // comparison it amounts to a case-sensitive prefix match on one of the nine brush
                // or pen property names. Once a key matches, enableUndo stays false for that entry
                // and for every later entry in this call, because nothing sets it back to true.
                if (entryParts[0].Length >= 11 && entryParts[0].Substring(0, 11) == "HeaderBrush") {
                    enableUndo = false;
                }
                else if (entryParts[0].Length >= 15 && entryParts[0].Substring(0, 15) == "HeaderLineBrush") {
                    // Width and height keys share leading letters with these names but fail the
                    // fixed-length comparison. HeaderLineHeight's first fifteen characters are
                    // "HeaderLineHeigh", not "HeaderLineBrush", so it is not treated as a brush
                    // key.
                    enableUndo = false;
                }
                else if (entryParts[0].Length >= 9 && entryParts[0].Substring(0, 9) == "BodyBrush") {
                    enableUndo = false;
                }
                else if (entryParts[0].Length >= 15 && entryParts[0].Substring(0, 15) == "FooterLineBrush") {
                    enableUndo = false;
                }
                else if (entryParts[0].Length >= 11 && entryParts[0].Substring(0, 11) == "FooterBrush") {
                    enableUndo = false;
                }
                else if (entryParts[0].Length >= 9 && entryParts[0].Substring(0, 9) == "BorderPen") {
                    // BorderWidth starts with "BorderWid" rather than "BorderPen", so it keeps its
                    // design-time write. The BorderPen.Color key does match, and switches the path
                    // for the rest of the string.
                    enableUndo = false;
                }
                else if (entryParts[0].Length >= 15 && entryParts[0].Substring(0, 15) == "HeaderBorderPen") {
                    // HeaderBorderWidth's first fifteen characters are "HeaderBorderWid", so it
                    // does not match here and stays on the design-time path.
                    enableUndo = false;
                }
                else if (entryParts[0].Length >= 13 && entryParts[0].Substring(0, 13) == "BodyBorderPen") {
                    enableUndo = false;
                }
                else if (entryParts[0].Length >= 15 && entryParts[0].Substring(0, 15) == "FooterBorderPen") {
                    // FooterBorderWidth reads "FooterBorderWid" over its first fifteen characters
                    // and does not match. Only the dotted FooterBorderPen keys trigger this
                    // branch.
                    enableUndo = false;
                }
                // Reached as true only when ApplyCurrentStyle called with true and no pen or brush
                // key has appeared yet. With the shown style strings, that means the thirteen keys
                // from HeaderForeColor through HeaderImageLayout.
                if (enableUndo) {
                    // Reads the property from pPanel rather than from panel and discards the
                    // result. The two are the same object in the only call that reaches this
                    // branch.
                    PropertyUtilities.GetPropertyValue(pPanel, entryParts[0], null);
                    // Writes the value as text through the design-time setter, which is the path
                    // ApplyCurrentStyle relies on for recording the change.
                    PropertyUtilities.SetDesignTimePropertyValue(panel, entryParts[0], entryParts[1]);
                }
                else {
                    // Used for every entry on the preview, and for pen and brush entries, plus
                    // everything after them, on the target. In ApplyCurrentStyle these writes land
                    // while the nine dummy brushes and pens are installed on pPanel.
                    PropertyUtilities.SetPropertyValue(panel, entryParts[0], entryParts[1]);
                }
            }
        }
        #endregion

        #region Private event handling methods

        /// <summary>
        /// Applies the chosen style to the preview, then checks whether it moved either
        /// image-layout setting. A moved setting gets its combo box updated and flagged to flash.
        /// Clearing the list selection leads to FindStyle(null), which returns "", and the style
        /// step becomes a no-op.
        /// </summary>
        private void listBoxStyles_SelectedIndexChanged(object sender, EventArgs e) {
            try {
                // Items are the name strings added by FillStylesList, so this cast holds. A
                // cleared selection gives null, which FindStyle never matches.
                string style = FindStyle((string)listBoxStyles.SelectedItem);
                // false keeps every write on the plain setter. The preview is never part of a
                // designer transaction.
                SetStyle(false, collapsingGroupPanelPreview, style);
                // Clears both flags, restores the combo colours and zeroes the step counter before
                // any comparison. This way a flash still running from an earlier selection is cut
                // off cleanly and restarts from red if needed.
                ResetChangeIndicator();
                // The combo still shows the preview's value from before the style was applied. A
                // difference therefore means the style just changed it. Styles whose
                // HeaderImageLayout is SizeToImage differ from the Central ones this way.
                if (collapsingGroupPanelPreview.HeaderImageLayout != (CollapsingGroupPanelImageLayout)comboBoxHeaderImageLayout.SelectedItem) {
                    // Setting SelectedItem raises the combo's own handler, which writes the same
                    // value back to the preview. That write is harmless, and it keeps combo and
                    // preview in step.
                    comboBoxHeaderImageLayout.SelectedItem = collapsingGroupPanelPreview.HeaderImageLayout;
                    pIndicateHeaderImageLayoutChanged = true;
                }
                // The shown style strings have a FooterImageAlign key but no FooterImageLayout
                // key. This branch fires only when the style leaves the preview's footer layout
                // different from the box.
                if (collapsingGroupPanelPreview.FooterImageLayout != (CollapsingGroupPanelImageLayout)comboBoxFooterImageLayout.SelectedItem) {
                    comboBoxFooterImageLayout.SelectedItem = collapsingGroupPanelPreview.FooterImageLayout;
                    pIndicateFooterImageLayoutChanged = true;
                }
                // Starts the fade when either box changed. Otherwise it switches the timer off,
                // which also stops a fade left over from the previous selection.
                timerOptionsChangeIndicator.Enabled = pIndicateHeaderImageLayoutChanged || pIndicateFooterImageLayoutChanged;
            }
            catch (Exception ex) {
                // Any failure while parsing or writing properties goes to
                // ExceptionHandler.Process. The dialog stays open with whatever part of the style
                // was applied before the failure.
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Like the four handlers below, this only updates the preview. The target receives the
        /// control's value later in ApplyCurrentStyle, read straight from the control.
        /// </summary>
        private void comboBoxCollapseDirection_SelectedIndexChanged(object sender, EventArgs e) {
            try {
                // Unboxes the item added by PopulateControls. Any item of another type would throw
                // here and be passed to ExceptionHandler.Process.
                collapsingGroupPanelPreview.CollapseDirection = (CollapseDirection)comboBoxCollapseDirection.SelectedItem;
            }
            catch (Exception ex) {
                ExceptionHandler.Process(ex);
            }
        }

        private void comboBoxCollapseMode_SelectedIndexChanged(object sender, EventArgs e) {
            try {
                // Runs both for user choices and for the selection made by InitialiseControls,
                // which is how the preview first picks up the target's collapse mode.
                collapsingGroupPanelPreview.CollapseMode = (CollapseMode)comboBoxCollapseMode.SelectedItem;
            }
            catch (Exception ex) {
                ExceptionHandler.Process(ex);
            }
        }

        private void comboBoxHeaderImageLayout_SelectedIndexChanged(object sender, EventArgs e) {
            try {
                // Also raised when the style selection handler moves this box. In that case it
                // rewrites the value the style has just given the preview.
                collapsingGroupPanelPreview.HeaderImageLayout = (CollapsingGroupPanelImageLayout)comboBoxHeaderImageLayout.SelectedItem;
            }
            catch (Exception ex) {
                ExceptionHandler.Process(ex);
            }
        }

        private void comboBoxFooterImageLayout_SelectedIndexChanged(object sender, EventArgs e) {
            try {
                // Updates only the preview's footer layout. ApplyCurrentStyle later writes the
                // box's value, not the preview's, to the target.
                collapsingGroupPanelPreview.FooterImageLayout = (CollapsingGroupPanelImageLayout)comboBoxFooterImageLayout.SelectedItem;
            }
            catch (Exception ex) {
                ExceptionHandler.Process(ex);
            }
        }

        private void checkBoxShowFooterWhenCollapsed_CheckedChanged(object sender, EventArgs e) {
            try {
                // Raised only when Checked actually changes, whether by the user or by
                // InitialiseControls.
                collapsingGroupPanelPreview.ShowFooterWhenCollapsed = checkBoxShowFooterWhenCollapsed.Checked;
            }
            catch (Exception ex) {
                ExceptionHandler.Process(ex);
            }
        }

        private void checkBoxAnimate_CheckedChanged(object sender, EventArgs e) {
            try {
                // Changes the preview's Animate setting, so collapsing the preview reflects the
                // box while the dialog is open.
                collapsingGroupPanelPreview.Animate = checkBoxAnimate.Checked;
            }
            catch (Exception ex) {
                ExceptionHandler.Process(ex);
            }
        }
        /// <summary>
        /// Runs before the dialog result takes effect, so the target is updated while the dialog is
        /// still showing. Failures are passed to ExceptionHandler.Process instead of escaping the
        /// click.
        /// </summary>
        private void buttonOk_Click(object sender, EventArgs e) {
            try {
                ApplyCurrentStyle();
            }
            catch (Exception ex) {
                ExceptionHandler.Process(ex);
            }
        }
        #endregion

        /// <summary>
        /// Writes the selected style and the six options to the target panel. It opens a designer
        /// transaction when a style is selected and a designer host exists. The nine pen and brush
        /// properties are temporarily swapped for fresh objects so SetStyle's plain writes fill
        /// those objects. The originals are then put back, and each filled object is assigned
        /// through the design-time setter. The options are written last, and the transaction, if
        /// any, is committed. With no style selected, only the options are written, outside any
        /// transaction.
        /// </summary>
        private void ApplyCurrentStyle() {
            DesignerTransaction transaction = null;
            string style = "";
            string[] styleEntries;
            string styleName;
            IDesignerHost dh;
            // -1 means no style was chosen. In that case style stays "", no transaction is opened,
            // and only the options are applied below.
            if (listBoxStyles.SelectedIndex != -1) {
                // Indexes styles directly instead of calling FindStyle. This is correct only while
                // the list items stay in the same order as the array, which FillStylesList
                // guarantees.
                style = styles[listBoxStyles.SelectedIndex];
                styleEntries = style.Split(';');
                // Same name extraction as FillStylesList. For "name=Standard blue" the name is
                // "Standard blue", and it is used only in the transaction description.
                styleName = styleEntries[0].Split('=')[1];
                // The host is looked up through the target panel. When it is null, the same
                // changes are still made, just without a transaction to group them.
                dh = (IDesignerHost)pPanel.GetDesignTimeService(typeof(IDesignerHost));
                if (dh != null) {
                    // For the style "Standard blue" the description reads "Apply style Standard
                    // blue to " followed by the panel's Name.
                    transaction = dh.CreateTransaction("Apply style " + styleName + " to " + pPanel.Name);
                }
            }
            // Skips the whole style block when no style was selected, leaving the panel's pens and
            // brushes untouched.
            if (style != "") {
                // Ensure that style can be set without undo items.
                // Create dummy brushes and pens.
                BrushDefinition dummyHeaderBrush = new BrushDefinition();
                BrushDefinition dummyHeaderLineBrush = new BrushDefinition();
                BrushDefinition dummyBodyBrush = new BrushDefinition();
                BrushDefinition dummyFooterLineBrush = new BrushDefinition();
                BrushDefinition dummyFooterBrush = new BrushDefinition();
                // Nine fresh objects in total, one for each property whose keys SetStyle sends
                // through the plain setter. Pens and brushes alike are made with their
                // parameterless constructors.
                PenDefinition dummyBorderPen = new PenDefinition();
                PenDefinition dummyHeaderBorderPen = new PenDefinition();
                PenDefinition dummyBodyBorderPen = new PenDefinition();
                PenDefinition dummyFooterBorderPen = new PenDefinition();
                // Store original property values.
                BrushDefinition originalHeaderBrush = pPanel.HeaderBrush;
                BrushDefinition originalHeaderLineBrush = pPanel.HeaderLineBrush;
                BrushDefinition originalBodyBrush = pPanel.BodyBrush;
                BrushDefinition originalFooterLineBrush = pPanel.FooterLineBrush;
                BrushDefinition originalFooterBrush = pPanel.FooterBrush;
                // These locals are the only references the method keeps to the panel's own
                // objects. The restore step below needs them to put the panel back before the
                // design-time assignments.
                PenDefinition originalBorderPen = pPanel.BorderPen;
                PenDefinition originalHeaderBorderPen = pPanel.HeaderBorderPen;
                PenDefinition originalBodyBorderPen = pPanel.BodyBorderPen;
                PenDefinition originalFooterBorderPen = pPanel.FooterBorderPen;
                // Set properties to dummies.
                pPanel.HeaderBrush = dummyHeaderBrush;
                // Plain property assignments, not PropertyUtilities calls, so the swap does not go
                // through the design-time setter.
                pPanel.HeaderLineBrush = dummyHeaderLineBrush;
                pPanel.BodyBrush = dummyBodyBrush;
                pPanel.FooterLineBrush = dummyFooterLineBrush;
                pPanel.FooterBrush = dummyFooterBrush;
                pPanel.BorderPen = dummyBorderPen;
                pPanel.HeaderBorderPen = dummyHeaderBorderPen;
                pPanel.BodyBorderPen = dummyBodyBorderPen;
                pPanel.FooterBorderPen = dummyFooterBorderPen;
                // Set style.
                SetStyle(true, pPanel, style);
                // Restore original properties.
                pPanel.HeaderBrush = originalHeaderBrush;
                pPanel.HeaderLineBrush = originalHeaderLineBrush;
                pPanel.BodyBrush = originalBodyBrush;
                pPanel.FooterLineBrush = originalFooterLineBrush;
                pPanel.FooterBrush = originalFooterBrush;
                pPanel.BorderPen = originalBorderPen;
                pPanel.HeaderBorderPen = originalHeaderBorderPen;
                pPanel.BodyBorderPen = originalBodyBorderPen;
                // From here on the panel again holds the objects it had on entry. The design-time
                // calls below therefore replace those originals, not the dummies.
                pPanel.FooterBorderPen = originalFooterBorderPen;
                // Apply undo items.
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "HeaderBrush", dummyHeaderBrush);
                // Each dummy, now carrying whatever SetStyle wrote through its property paths, is
                // assigned as a whole value. The result is one design-time change per pen or brush
                // property, inside the transaction when one exists.
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "HeaderLineBrush", dummyHeaderLineBrush);
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "BodyBrush", dummyBodyBrush);
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "FooterLineBrush", dummyFooterLineBrush);
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "FooterBrush", dummyFooterBrush);
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "BorderPen", dummyBorderPen);
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "HeaderBorderPen", dummyHeaderBorderPen);
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "BodyBorderPen", dummyBodyBorderPen);
                PropertyUtilities.SetDesignTimePropertyValue(pPanel, "FooterBorderPen", dummyFooterBorderPen);
            }
            // The options are written after the style so the controls have the last word. If the
            // user changed the header layout box after picking a style, that choice replaces the
            // HeaderImageLayout value the style wrote earlier.
            PropertyUtilities.SetDesignTimePropertyValue(pPanel, "CollapseDirection", comboBoxCollapseDirection.SelectedItem);
            PropertyUtilities.SetDesignTimePropertyValue(pPanel, "CollapseMode", comboBoxCollapseMode.SelectedItem);
            PropertyUtilities.SetDesignTimePropertyValue(pPanel, "HeaderImageLayout", comboBoxHeaderImageLayout.SelectedItem);
            PropertyUtilities.SetDesignTimePropertyValue(pPanel, "FooterImageLayout", comboBoxFooterImageLayout.SelectedItem);
            // Check box states are passed as booleans, while the combo values above are passed as
            // the boxed enum items from PopulateControls.
            PropertyUtilities.SetDesignTimePropertyValue(pPanel, "Animate", checkBoxAnimate.Checked);
            PropertyUtilities.SetDesignTimePropertyValue(pPanel, "ShowFooterWhenCollapsed", checkBoxShowFooterWhenCollapsed.Checked);
            // Null when no style was selected or no designer host was found. In either case all
            // writes above were made individually.
            if (transaction != null) {
                transaction.Commit();
            }
        }

        #region Fields

        /// <summary>
        /// The panel being styled, passed to the constructor. It is read when the dialog opens and
        /// written only by ApplyCurrentStyle.
        /// </summary>
        private CollapsingGroupPanel pPanel;
        /// <summary>
        /// Set by the style selection handler when a style changes the header layout, cleared by
        /// ResetChangeIndicator, and read on each timer tick.
        /// </summary>
        private bool pIndicateHeaderImageLayoutChanged;
        /// <summary>
        /// Footer counterpart of the header flag, with the same lifecycle.
        /// </summary>
        private bool pIndicateFooterImageLayoutChanged;
        /// <summary>
        /// Current fade step, from 0 up to CHANGE_INDICATOR_TICKS + 1. It is reset to 0 before each
        /// new selection is checked.
        /// </summary>
        private int pChangeIndicatorCount;

        #endregion

        #region Private methods for change indicator

        /// <summary>
        /// Puts both boxes back to the normal window colour at once, so a fade interrupted part way
        /// does not leave a tint. It does not stop the timer; the selection handler decides that
        /// right after calling this.
        /// </summary>
        private void ResetChangeIndicator() {
            pChangeIndicatorCount = 0;
            pIndicateHeaderImageLayoutChanged = false;
            pIndicateFooterImageLayoutChanged = false;
            comboBoxHeaderImageLayout.BackColor = SystemColors.Window;
            comboBoxFooterImageLayout.BackColor = SystemColors.Window;
        }

        #endregion

        #region Private event handling methods for change indicator

        /// <summary>
        /// Each tick colours the flagged boxes one step further along a transition from red to the
        /// window colour, then advances the counter. Unflagged boxes keep their colour, so only a
        /// changed box flashes.
        /// </summary>
        private void timerOptionsChangeIndicator_Tick(object sender, EventArgs e) {
            // Step pChangeIndicatorCount of 20. The first tick asks GetTransitionColor for step 0,
            // and the eleventh tick for step 10. The final tick, with the counter at 20, requests
            // the last step of the fade.
            Color backColor = AnimationEffects.GetTransitionColor(Color.Red, SystemColors.Window, pChangeIndicatorCount, CHANGE_INDICATOR_TICKS);
            if (pIndicateHeaderImageLayoutChanged) {
                comboBoxHeaderImageLayout.BackColor = backColor;
            }
            if (pIndicateFooterImageLayoutChanged) {
                comboBoxFooterImageLayout.BackColor = backColor;
            }
            pChangeIndicatorCount++;
            // After the tick that used step 20 the counter becomes 21, which exceeds 20, so the
            // timer stops. Both flags are left set until the next ResetChangeIndicator.
            if (pChangeIndicatorCount > CHANGE_INDICATOR_TICKS) {
                timerOptionsChangeIndicator.Enabled = false;
            }
        }

        #endregion


    }
}
