/*
 * Provides a design-time gallery dialog for a ButtonBar. The user picks a named colour style and
 * layout options, sees them on a horizontal and a vertical preview bar, and the choices are
 * written back to the edited bar only when Ok is pressed. Each style is one semicolon-separated
 * string: token 0 is the display name, token 1 is a ButtonBarStyle enum name, and tokens 2 to 12
 * are bracketed colours. The list box shows these strings in array order, so a selected index is
 * used directly as an index into the styles array. Preview changes assign properties directly,
 * while the final apply goes through PropertyUtilities inside a designer transaction when a
 * designer host is available.
 */
namespace DorteRix.Controls.Bars
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.ComponentModel.Design;
    using System.Resources;
	using System.Windows.Forms;

	/// <summary>
	/// Modal form with a fixed border that edits the ButtonBar passed to its constructor and uses
	/// its own two bars as previews.
	/// </summary>
	internal class ButtonBarStyleGallaryDialog : System.Windows.Forms.Form
	{
        /// <summary>
        /// The bar being styled; it is touched only in the constructor, to read its current
        /// options, and in ApplyCurrentStyle, to write the results.
        /// </summary>
        private ButtonBar pButtonBar;
        /// <summary>
        /// Each entry needs at least 13 tokens, because SetButtonBarColors reads indexes 2 to 12,
        /// and token 1 must parse as a ButtonBarStyle name. The list box is filled in this order
        /// and indexed back into this array, so reordering or inserting entries keeps the two in
        /// step automatically.
        /// </summary>
        private string[] styles = new string[]{
                   "Standard black;Standard;[255,198,86];[8,55,166];[Gray];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Standard blue;Standard;[255,198,86];[8,55,166];[173,209,255];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Standard red;Standard;[255,198,86];[8,55,166];[Tomato];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Standard green;Standard;[255,198,86];[8,55,166];[DarkGreen];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Standard yellow;Standard;[255,198,86];[8,55,166];[Gold];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Explorer;Explorer;[Gainsboro];[Black];[Control];[Transparent];[210, 210, 200];[White];[ControlText];[230, 230, 230];[Black];[215, 215, 215];[White]",
                   "Explorer black;Explorer;[Silver];[Black];[DarkGray];[Transparent];[DimGray];[White];[ControlText];[230, 230, 230];[Black];[LightGray];[Black]",
                   "Explorer blue;Explorer;[193,229,255];[Black];[173,209,255];[Transparent];[103,139,255];[White];[Black];[213,249,255];[Black];[143,179,255];[White]",
                   "Explorer red;Explorer;[255,178,178];[Black];[Tomato];[Transparent];[DarkRed];[White];[Black];[255,208,208];[Black];[IndianRed];[Black]",
                   "Explorer green;Explorer;[180,180,0];[Black];[DarkGreen];[Transparent];[192,192,0];[White];[White];[200,200,0];[Black];[150,150,0];[Black]",
                   "Explorer yellow;Explorer;[Khaki];[Black];[Gold];[Transparent];[DarkGoldenrod];[White];[Black];[LemonChiffon];[Black];[Goldenrod];[Black]",
                   "Media player;Funky;[97,142,199];[Black];[97,142,199];[Transparent];[Orange];[White];[Black];[117,162,219];[Black];[87,132,189];[White]",
                   "Media player black;Funky;[DarkGray];[Black];[Gray];[Transparent];[Orange];[White];[Black];[LightGray];[Black];[DimGray];[White]",
                   "Media player blue;Funky;[97,142,199];[Black];[173,209,255];[Transparent];[Orange];[White];[Black];[117,162,219];[Black];[87,132,189];[White]",
                   "Media player red;Funky;[255,128,128];[Black];[Tomato];[Transparent];[Orange];[White];[Black];[255,192,192];[Black];[192,0,0];[White]",
                   "Media player green;Funky;[DarkSeaGreen];[Black];[Green];[Transparent];[Orange];[White];[Black];[LightGreen];[Black];[DarkGreen];[White]",
                   "Media player yellow;Funky;[PaleGoldenrod];[Black];[Gold];[Transparent];[Orange];[White];[Black];[LemonChiffon];[Black];[Goldenrod];[White]",
                   "Office 2007 black;Office2007;[255,198,86];[8,55,166];[Gray];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Office 2007 blue;Office2007;[255,198,86];[8,55,166];[173,209,255];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Office 2007 red;Office2007;[255,198,86];[8,55,166];[Tomato];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Office 2007 green;Office2007;[255,198,86];[8,55,166];[DarkGreen];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Office 2007 yellow;Office2007;[255,198,86];[8,55,166];[Gold];[Transparent];[255,171,63];[0,0,0];[ControlText];[255,213,103];[8,55,166];[251,140,60];[8,55,166]",
                   "Mac;Mac;[LightGray];[Red];[WhiteSmoke];[DarkGray];[SteelBlue];[White];[Black];[Gainsboro];[Red];[SkyBlue];[White]",
                   "Mac black;Mac;[Silver];[Black];[DarkGray];[DarkGray];[DimGray];[White];[Black];[230, 230, 230];[Black];[LightGray];[Black]",
                   "Mac blue;Mac;[193,229,255];[Black];[173,209,255];[173,209,255];[103,139,255];[White];[Black];[213,249,255];[Black];[143,179,255];[White]",
                   "Mac red;Mac;[255,178,178];[Black];[Tomato];[Tomato];[DarkRed];[White];[Black];[255,208,208];[Black];[IndianRed];[Black]",
                   "Mac green;Mac;[180,180,0];[Black];[DarkGreen];[DarkGreen];[192,192,0];[White];[White];[200,200,0];[Black];[150,150,0];[Black]",
                   "Mac yellow;Mac;[Khaki];[Black];[Gold];[Gold];[DarkGoldenrod];[White];[Black];[LemonChiffon];[Black];[Goldenrod];[Black]",
                   "Modern;Modern;[255,224,192];[64,64,64];[White];[Transparent];[RosyBrown];[White];[Black];[255,192,128];[Black];[255,128,128];[Gray]",
                   "Modern black;Modern;[255,224,192];[64,64,64];[DarkGray];[Transparent];[RosyBrown];[White];[Black];[255,192,128];[Black];[255,128,128];[Gray]",
                   "Modern blue;Modern;[255,224,192];[64,64,64];[173,209,255];[Transparent];[RosyBrown];[White];[Black];[255,192,128];[Black];[255,128,128];[Gray]",
                   "Modern red;Modern;[255,224,192];[64,64,64];[Tomato];[Transparent];[RosyBrown];[White];[Black];[255,192,128];[Black];[255,128,128];[Gray]",
                   "Modern green;Modern;[255,224,192];[64,64,64];[DarkGreen];[Transparent];[RosyBrown];[White];[Black];[255,192,128];[Black];[255,128,128];[Gray]",
                   "Modern yellow;Modern;[255,224,192];[64,64,64];[Gold];[Transparent];[RosyBrown];[White];[Black];[255,192,128];[Black];[255,128,128];[Gray]",
                   "Vista black;Vista;[Silver];[Black];[DarkGray];[DarkGray];[DimGray];[White];[ControlText];[230, 230, 230];[Black];[LightGray];[Black]",
                   "Vista blue;Vista;[193,229,255];[Black];[173,209,255];[173,209,255];[103,139,255];[White];[Black];[213,249,255];[Black];[143,179,255];[White]",
                   "Vista red;Vista;[255,178,178];[Black];[Tomato];[Tomato];[DarkRed];[White];[Black];[255,208,208];[Black];[IndianRed];[Black]",
                   "Vista green;Vista;[180,180,0];[Black];[DarkGreen];[DarkGreen];[192,192,0];[White];[White];[200,200,0];[Black];[150,150,0];[Black]",
                   "Vista yellow;Vista;[Khaki];[Black];[Gold];[Gold];[DarkGoldenrod];[White];[Black];[LemonChiffon];[Black];[Goldenrod];[Black]"};
		/// <summary>
		/// Owns the image lists and context menus created with it in InitializeComponent, and is
		/// disposed in Dispose.
		/// </summary>
		private System.ComponentModel.IContainer components;
        private ButtonBar buttonBarHorizontal;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ListBox listBoxStyles;
        private System.Windows.Forms.ImageList imageList;
        private System.Windows.Forms.ImageList imageSmallList;
        private ButtonBarButton buttonBarButton1;
        private ButtonBarButton buttonBarButton2;
        private ButtonBarButton buttonBarButton3;
        private ButtonBarSeparator buttonBarSeparator1;
        private ButtonBarButton buttonBarButton4;
        private ButtonBarButton buttonBarButton5;
        private ButtonBarButton buttonBarButton6;
        private ContextMenuStrip contextMenuStripHorizontal;
        private ToolStripMenuItem toolStripMenuItem1;
        private ToolStripMenuItem toolStripMenuItem2;
        private ToolStripMenuItem toolStripMenuItem3;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem toolStripMenuItem4;
        private ToolStripMenuItem toolStripMenuItem5;
        private ButtonBarSeparator buttonBarSeparator2;
        private ButtonBar buttonBarVertical;
        private ButtonBarButton buttonBarButton7;
        private ButtonBarButton buttonBarButton8;
        private ButtonBarButton buttonBarButton9;
        private ButtonBarSeparator buttonBarSeparator3;
        private ButtonBarButton buttonBarButton10;
        private ButtonBarButton buttonBarButton11;
        private ButtonBarSeparator buttonBarSeparator4;
        private ButtonBarButton buttonBarButton12;
        private ContextMenuStrip contextMenuStripVertical;
        private ToolStripMenuItem toolStripMenuItem6;
        private ToolStripMenuItem toolStripMenuItem7;
        private ToolStripMenuItem toolStripMenuItem8;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem toolStripMenuItem9;
        private ToolStripMenuItem toolStripMenuItem10;
        private GroupBox groupBox4;
        private GroupBox groupBox6;
        private RadioButton radioButtonLargeImages;
        private RadioButton radioButtonSmallImages;
        private GroupBox groupBox5;
        private RadioButton radioButtonShowTextLabels;
        private RadioButton radioButtonSelectiveTextLabels;
        private RadioButton radioButtonNoTextLabels;
        private CheckBox checkBoxAnimate;
        private CommandButton buttonCancel;
        private CommandButton buttonOk;
        private Panel panel1;
        private Panel panel2;
        private Panel panel3;
        private Label label1;
        private Label label2;
        private Panel panel4;
        private Panel panel5;
        private GroupBox groupBox1;
        private RadioButton radioButtonGradientTip;
        private RadioButton radioButtonStandardTip;
        private ToolStripMenuItem item1ToolStripMenuItem1;
        private ToolStripMenuItem item2ToolStripMenuItem1;
        private ToolStripMenuItem item3ToolStripMenuItem1;
        private ToolStripSeparator item4ToolStripMenuItem1;
        private ToolStripMenuItem item1ToolStripMenuItem;
        private ToolStripMenuItem item2ToolStripMenuItem;
        private ToolStripMenuItem item3ToolStripMenuItem;
        private ToolStripSeparator item4ToolStripMenuItem;
        private ToolStripMenuItem sendAndReceiveToolStripMenuItem;
        private ToolStripMenuItem sendWithHotMailToolStripMenuItem;
        private ToolStripMenuItem sendAndReceiveGMailToolStripMenuItem;
        private ToolStripMenuItem sendAndReceiveGMailToolStripMenuItem1;

        /// <summary>
        /// InitializeComponent must run first, because every control used below is created there.
        /// Setting Checked on the option controls raises their CheckedChanged handlers, so this
        /// also copies the target bar's options onto both preview bars. No style is selected
        /// afterwards, so the preview colours stay as designed until the user picks one.
        /// </summary>
        public ButtonBarStyleGallaryDialog(ButtonBar buttonBar)
		{
            // Required for Win Form Designer support
            //
            this.InitializeComponent();

            // Save the control we are building the styles for 
            //
            pButtonBar = buttonBar;

            // Fill the listbox with the names of the styles
            //
            this.FillStylesListBox();

            // Initialize the options
            //
            checkBoxAnimate.Checked = pButtonBar.Animate;

            // ShowNoText and ShowSelectiveText are mapped explicitly; ShowText and any other value
            // fall through to the show-text radio button.
            if (pButtonBar.TextOptions == ButtonBarTextOptions.ShowNoText)
            {
                radioButtonNoTextLabels.Checked = true;
            }
            else if (pButtonBar.TextOptions == ButtonBarTextOptions.ShowSelectiveText)
            {
                radioButtonSelectiveTextLabels.Checked = true;
            }
            else
            {
                radioButtonShowTextLabels.Checked = true;
            }

            // The false case checks the large-images radio button, which is also the designer
            // default.
            if (pButtonBar.SmallImages)
            {
                radioButtonSmallImages.Checked = true;
            }
            else
            {
                radioButtonLargeImages.Checked = true;
            }

            // Only Gradient selects the gradient tip; Standard and any other value select the
            // standard tip.
            switch (pButtonBar.TipAppearance)
            {
              case TipAppearance.Gradient:   radioButtonGradientTip.Checked = true; break;
              default:                       radioButtonStandardTip.Checked = true; break;
            }
        }

        /// <summary>
        /// Used only for the previews: it applies the style with persist set to false to both
        /// preview bars. For "Mac blue", token 1 is "Mac", so both previews get ButtonBarStyle.Mac
        /// and then the Mac blue colours.
        /// </summary>
        private void ApplyStyle(string styleString)
        {
            // we have a style
            //
            string[] styleTokens = styleString.Split(';');
            // Enum.Parse is case-sensitive here and throws if the name is unknown; the list-box
            // handler catches this and passes it to ExceptionHandler.
            ButtonBarStyle style = (ButtonBarStyle)Enum.Parse(typeof(ButtonBarStyle), styleTokens[1]);
            
            // do horizontal
            //
            buttonBarHorizontal.Style = style;
            this.SetButtonBarColors(false, buttonBarHorizontal, styleTokens);

            // do vertical
            //
            buttonBarVertical.Style = style;
            this.SetButtonBarColors(false, buttonBarVertical, styleTokens);
        }

        /// <summary>
        /// Maps tokens 2 to 12 to eleven colour properties by position. With
        /// persistChangesInDesigner true, each value is passed to
        /// PropertyUtilities.SetDesignTimePropertyValue by property name as a string, so a renamed
        /// ButtonBar property is not caught by the compiler. With false, the values are assigned
        /// directly.
        /// </summary>
        private void SetButtonBarColors(bool persistChangesInDesigner, ButtonBar buttonBar, string[] styleTokens)
        {
            // All colours are parsed before any are applied, so a bad token throws before the bar
            // is partly recoloured. For "Standard black", token 4 "[Gray]" becomes BackColor Gray
            // and token 5 "[Transparent]" becomes ButtonBackColor.
            Color activeBackColor      = StringToColor(styleTokens[2]);
            Color activeForeColor      = StringToColor(styleTokens[3]);
            Color backColor            = StringToColor(styleTokens[4]);
            Color buttonBackColor      = StringToColor(styleTokens[5]);
            Color checkedBackColor     = StringToColor(styleTokens[6]);
            Color checkedForeColor     = StringToColor(styleTokens[7]);
            Color foreColor            = StringToColor(styleTokens[8]);
            Color hotBackColor         = StringToColor(styleTokens[9]);
            Color hotForeColor         = StringToColor(styleTokens[10]);
            Color pressedBackColor     = StringToColor(styleTokens[11]);
            Color pressedForeColor     = StringToColor(styleTokens[12]);

            if (persistChangesInDesigner)
            {
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "ActiveBackColor", activeBackColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "ActiveForeColor", activeForeColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "BackColor", backColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "ButtonBackColor", buttonBackColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "CheckedBackColor", checkedBackColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "CheckedForeColor", checkedForeColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "ForeColor", foreColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "HotBackColor", hotBackColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "HotForeColor", hotForeColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "PressedBackColor", pressedBackColor);
                PropertyUtilities.SetDesignTimePropertyValue(buttonBar, "PressedForeColor", pressedForeColor);
            }
            else
            {
                buttonBar.ActiveBackColor = activeBackColor;
                buttonBar.ActiveForeColor = activeForeColor;
                buttonBar.BackColor = backColor;
                buttonBar.ButtonBackColor = buttonBackColor;
                buttonBar.CheckedBackColor = checkedBackColor;
                buttonBar.CheckedForeColor = checkedForeColor;
                buttonBar.ForeColor = foreColor;
                buttonBar.HotBackColor = hotBackColor;
                buttonBar.HotForeColor = hotForeColor;
                buttonBar.PressedBackColor = pressedBackColor;
                buttonBar.PressedForeColor = pressedForeColor;
            }
        }

        /// <summary>
        /// Clears the list first so that calling this again does not duplicate names. One item is
        /// added per styles entry, in array order, which keeps SelectedIndex aligned with the
        /// array.
        /// </summary>
        private void FillStylesListBox()
        {
            listBoxStyles.Items.Clear();
            foreach (string style in this.styles)
            {
                // tokenize
                //
                string[] styleTokens = style.Split(';');
                listBoxStyles.Items.Add(styleTokens[0]);
            }
        }

        /// <summary>
        /// Parses one bracketed colour token: exactly three comma-separated parts are read as red,
        /// green and blue, and anything else is treated as a colour name.
        /// </summary>
        private static Color StringToColor(string color)
        {
            Color displayColor;
            // Drops the first and last characters, the brackets. A token shorter than two
            // characters would make Substring throw.
            string colorText = color.Substring(1, color.Length - 2);

            // Is the color part of rgb or is it a colorname?
            //
            string[] rgbList = colorText.Split(',');

            // "[210, 210, 200]" also lands here: int.Parse with its default number style accepts
            // the leading spaces, giving FromArgb(210, 210, 200) with full alpha.
            if (rgbList.Length == 3)
            {
                displayColor = Color.FromArgb(int.Parse(rgbList[0]), int.Parse(rgbList[1]), int.Parse(rgbList[2]));
            }
            else
            {
                // A name such as "ControlText" or "Transparent" resolves through Color.FromName. A
                // one-part token like "[Gray]" reaches this branch because splitting it yields a
                // single element.
                displayColor = Color.FromName(colorText);
            }
            return(displayColor);
        }

        /// <summary>
        /// Copies the checkbox state to both previews only; the edited bar is updated in
        /// ApplyCurrentStyle.
        /// </summary>
        private void checkBoxAnimate_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                buttonBarHorizontal.Animate = checkBoxAnimate.Checked;
                buttonBarVertical.Animate = checkBoxAnimate.Checked;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Checked is not tested, so this also runs when the button is cleared because another
        /// button in its group is picked.
        /// </summary>
        private void radioButtonNoTextLabels_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                buttonBarHorizontal.TextOptions = ButtonBarTextOptions.ShowNoText;
                buttonBarVertical.TextOptions = ButtonBarTextOptions.ShowNoText;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Like the other text-option handlers, it runs on both checking and clearing and sets both
        /// previews.
        /// </summary>
        private void radioButtonSelectiveTextLabels_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                buttonBarHorizontal.TextOptions = ButtonBarTextOptions.ShowSelectiveText;
                buttonBarVertical.TextOptions = ButtonBarTextOptions.ShowSelectiveText;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void radioButtonShowTextLabels_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                buttonBarHorizontal.TextOptions = ButtonBarTextOptions.ShowText;
                buttonBarVertical.TextOptions = ButtonBarTextOptions.ShowText;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Preview only; the target bar's SmallImages is written from
        /// radioButtonSmallImages.Checked in ApplyCurrentStyle.
        /// </summary>
        private void radioButtonSmallImages_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                buttonBarHorizontal.SmallImages = true;
                buttonBarVertical.SmallImages = true;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// The counterpart of the small-images handler; it also runs when its button is cleared.
        /// </summary>
        private void radioButtonLargeImages_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                buttonBarHorizontal.SmallImages = false;
                buttonBarVertical.SmallImages = false;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// The gradient radio button has no handler of its own, so this one covers both cases. When
        /// the gradient button is picked, the standard button is cleared, this runs with Checked
        /// false, and both previews get Gradient.
        /// </summary>
        private void radioButtonStandardTip_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                buttonBarHorizontal.TipAppearance = radioButtonStandardTip.Checked ? TipAppearance.Standard : TipAppearance.Gradient;
                buttonBarVertical.TipAppearance = radioButtonStandardTip.Checked ? TipAppearance.Standard : TipAppearance.Gradient;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Runs on every selection change, so each click restyles both previews immediately without
        /// touching the edited bar.
        /// </summary>
        private void listBoxStyles_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // the selected index is interpreted as the index of the styles array so check this out first
                //
                if (listBoxStyles.SelectedIndex >= 0)
                {
                    // apply the selected style
                    //
                    this.ApplyStyle(this.styles[listBoxStyles.SelectedIndex]);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// The Ok button's DialogResult closes the dialog after this handler runs. Failures while
        /// applying are caught and passed to ExceptionHandler.
        /// </summary>
        private void buttonOk_Click(object sender, System.EventArgs e)
        {
            try
            {
                this.ApplyCurrentStyle();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Writes the dialog's choices to the edited bar. Style and colours are written only when a
        /// style is selected, while tip, text, image and animate options are always written. Every
        /// write goes through PropertyUtilities.SetDesignTimePropertyValue.
        /// </summary>
        private void ApplyCurrentStyle()
        {
            // get the design host service and create a transaction
            //
            DesignerTransaction t = null;

            // -1 means the user never picked a style, so the bar keeps its current style and
            // colours.
            if (listBoxStyles.SelectedIndex != -1)
            {
                // you were playing
                //
                string style = this.styles[listBoxStyles.SelectedIndex];
                string[] styleTokens = style.Split(';');

                // The host is null when no design-time service is available; the properties are
                // then still set, just without a transaction.
                IDesignerHost host = (IDesignerHost)pButtonBar.GetDesignTimeService(typeof(IDesignerHost));

                if (host != null)
                {
                    // The transaction groups all the property changes below into one designer undo
                    // step, named for example "Apply style Mac blue to buttonBar1".
                    t = host.CreateTransaction("Apply style " + styleTokens[0] + " to " + pButtonBar.Name);
                }

                // now loop through the other properties and apply the style
                //
                ButtonBarStyle barStyle = (ButtonBarStyle)Enum.Parse(typeof(ButtonBarStyle), styleTokens[1]);
                // Style is written before the colours, so the chosen colours are applied after the
                // style change rather than before it.
                PropertyUtilities.SetDesignTimePropertyValue(pButtonBar, "Style", barStyle);
                this.SetButtonBarColors(true, pButtonBar, styleTokens);
            }

            // set the other properties
            // 
            PropertyUtilities.SetDesignTimePropertyValue(pButtonBar, "TipAppearance", this.GetTipAppearance());
            // The getters read the radio buttons rather than the preview bars, so the value
            // written matches what the dialog shows.
            PropertyUtilities.SetDesignTimePropertyValue(pButtonBar, "TextOptions", this.GetTextOptions());
            PropertyUtilities.SetDesignTimePropertyValue(pButtonBar, "SmallImages", radioButtonSmallImages.Checked);
            PropertyUtilities.SetDesignTimePropertyValue(pButtonBar, "Animate", checkBoxAnimate.Checked);

            // Commit runs only when a transaction was created; without a host there is nothing to
            // commit.
            if (t != null)
            {
                t.Commit();
            }
        }

        /// <summary>
        /// Gradient is returned only when its radio button is checked; otherwise the result is
        /// Standard.
        /// </summary>
        private TipAppearance GetTipAppearance()
        {
            if (radioButtonGradientTip.Checked)
            {
                return TipAppearance.Gradient;
            }
            return TipAppearance.Standard;
        }

        /// <summary>
        /// Checks the buttons in order show, then selective; if neither is checked, the result is
        /// ShowNoText.
        /// </summary>
        private ButtonBarTextOptions GetTextOptions()
        {
            if (this.radioButtonShowTextLabels.Checked)
            {
                return ButtonBarTextOptions.ShowText;
            }

            if (radioButtonSelectiveTextLabels.Checked)
            {
                return ButtonBarTextOptions.ShowSelectiveText;
            }

            return ButtonBarTextOptions.ShowNoText;
        }
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
		{
			// Only a managed dispose releases the container, which holds the image lists and both
			// context menus.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        /// <summary>
        /// Builds the layout, with the style list on the left, options in the middle, the vertical
        /// preview on the right and the horizontal preview below. Each preview bar holds eight
        /// items at indexes 0 to 7: three check buttons in GroupA, separators at 3 and 6, and a
        /// Send sub-button with its own context menu. Both bars share the same large and small
        /// image lists, so ImageIndex values refer to the same icons. The designer defaults are
        /// gradient tip, large images and selective text.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ButtonBarStyleGallaryDialog));
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.imageSmallList = new System.Windows.Forms.ImageList(this.components);
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.listBoxStyles = new System.Windows.Forms.ListBox();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem5 = new System.Windows.Forms.ToolStripMenuItem();
            this.panel1 = new System.Windows.Forms.Panel();
            this.buttonCancel = new DorteRix.Controls.Bars.CommandButton();
            this.buttonOk = new DorteRix.Controls.Bars.CommandButton();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.toolStripMenuItem6 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem7 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem8 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem9 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem10 = new System.Windows.Forms.ToolStripMenuItem();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.panel4 = new System.Windows.Forms.Panel();
            this.buttonBarVertical = new DorteRix.Controls.Bars.ButtonBar();
            this.panel5 = new System.Windows.Forms.Panel();
            this.buttonBarHorizontal = new DorteRix.Controls.Bars.ButtonBar();
            this.buttonBarButton1 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarButton2 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarButton3 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarSeparator1 = new DorteRix.Controls.Bars.ButtonBarSeparator();
            this.buttonBarButton4 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarButton5 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarButton6 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.contextMenuStripHorizontal = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.item1ToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.item2ToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.item3ToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.item4ToolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.sendAndReceiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sendAndReceiveGMailToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.buttonBarSeparator2 = new DorteRix.Controls.Bars.ButtonBarSeparator();
            this.buttonBarButton7 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarButton8 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarButton9 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarSeparator3 = new DorteRix.Controls.Bars.ButtonBarSeparator();
            this.buttonBarButton10 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarButton11 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.buttonBarSeparator4 = new DorteRix.Controls.Bars.ButtonBarSeparator();
            this.buttonBarButton12 = new DorteRix.Controls.Bars.ButtonBarButton();
            this.contextMenuStripVertical = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.item1ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.item2ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.item3ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.item4ToolStripMenuItem = new System.Windows.Forms.ToolStripSeparator();
            this.sendWithHotMailToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sendAndReceiveGMailToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.radioButtonGradientTip = new System.Windows.Forms.RadioButton();
            this.radioButtonStandardTip = new System.Windows.Forms.RadioButton();
            this.groupBox6 = new System.Windows.Forms.GroupBox();
            this.radioButtonLargeImages = new System.Windows.Forms.RadioButton();
            this.radioButtonSmallImages = new System.Windows.Forms.RadioButton();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.radioButtonShowTextLabels = new System.Windows.Forms.RadioButton();
            this.radioButtonSelectiveTextLabels = new System.Windows.Forms.RadioButton();
            this.radioButtonNoTextLabels = new System.Windows.Forms.RadioButton();
            this.checkBoxAnimate = new System.Windows.Forms.CheckBox();
            this.groupBox2.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.buttonCancel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.buttonOk)).BeginInit();
            this.panel4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.buttonBarVertical)).BeginInit();
            this.panel5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.buttonBarHorizontal)).BeginInit();
            this.contextMenuStripHorizontal.SuspendLayout();
            this.contextMenuStripVertical.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox6.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageList
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "upnpui_dll_Ico38_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(1, "shell32_dll_Ico361_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(2, "shell32_dll_Ico367_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(3, "shell32_dll_Ico373_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(4, "shell32_dll_Ico378_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(5, "shell32_dll_Ico390_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(6, "shell32_dll_Ico421_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(7, "shell32_dll_Ico427_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(8, "shell32_dll_Ico439_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(9, "shell32_dll_Ico477_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(10, "shell32_dll_Ico488_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(11, "shell32_dll_Ico493_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(12, "shell32_dll_Ico606_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(13, "shell32_dll_Ico667_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(14, "shell32_dll_Ico678_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(15, "shell32_dll_Ico841_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(16, "shell32_dll_Ico853_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(17, "shell32_dll_Ico865_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(18, "shell32_dll_Ico877_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(19, "shell32_dll_Ico982_ico_Ico1.ico");
            this.imageList.Images.SetKeyName(20, "shell32_dll_Ico1161_ico_Ico1.ico");
            // 
            // imageSmallList
            // 
            this.imageSmallList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageSmallList.ImageStream")));
            this.imageSmallList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageSmallList.Images.SetKeyName(0, "upnpui_dll_Ico38_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(1, "shell32_dll_Ico361_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(2, "shell32_dll_Ico367_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(3, "shell32_dll_Ico373_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(4, "shell32_dll_Ico378_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(5, "shell32_dll_Ico390_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(6, "shell32_dll_Ico421_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(7, "shell32_dll_Ico427_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(8, "shell32_dll_Ico439_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(9, "shell32_dll_Ico477_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(10, "shell32_dll_Ico488_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(11, "shell32_dll_Ico493_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(12, "shell32_dll_Ico606_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(13, "shell32_dll_Ico667_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(14, "shell32_dll_Ico678_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(15, "shell32_dll_Ico841_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(16, "shell32_dll_Ico853_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(17, "shell32_dll_Ico865_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(18, "shell32_dll_Ico877_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(19, "shell32_dll_Ico982_ico_Ico1.ico");
            this.imageSmallList.Images.SetKeyName(20, "shell32_dll_Ico1161_ico_Ico1.ico");
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.listBoxStyles);
            this.groupBox2.Location = new System.Drawing.Point(5, 4);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(154, 352);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Styles";
            // 
            // listBoxStyles
            // 
            this.listBoxStyles.FormattingEnabled = true;
            this.listBoxStyles.IntegralHeight = false;
            this.listBoxStyles.Location = new System.Drawing.Point(9, 17);
            this.listBoxStyles.Name = "listBoxStyles";
            this.listBoxStyles.Size = new System.Drawing.Size(138, 327);
            this.listBoxStyles.TabIndex = 0;
            this.listBoxStyles.SelectedIndexChanged += new System.EventHandler(this.listBoxStyles_SelectedIndexChanged);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem1.Text = "Send all";
            // 
            // toolStripMenuItem2
            // 
            this.toolStripMenuItem2.Name = "toolStripMenuItem2";
            this.toolStripMenuItem2.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem2.Text = "Receive all";
            // 
            // toolStripMenuItem3
            // 
            this.toolStripMenuItem3.Name = "toolStripMenuItem3";
            this.toolStripMenuItem3.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem3.Text = "Send and receive all";
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(178, 6);
            // 
            // toolStripMenuItem4
            // 
            this.toolStripMenuItem4.Name = "toolStripMenuItem4";
            this.toolStripMenuItem4.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem4.Text = "Clear";
            // 
            // toolStripMenuItem5
            // 
            this.toolStripMenuItem5.Name = "toolStripMenuItem5";
            this.toolStripMenuItem5.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem5.Text = "Open";
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.Color.Silver;
            this.panel1.Controls.Add(this.buttonCancel);
            this.panel1.Controls.Add(this.buttonOk);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 485);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(610, 42);
            this.panel1.TabIndex = 4;
            // 
            // buttonCancel
            // 
            this.buttonCancel.AutomaticSize = false;
            this.buttonCancel.BackColor = System.Drawing.Color.SteelBlue;
            this.buttonCancel.ButtonStyle = DorteRix.Controls.Bars.ButtonStyle.Vista;
            this.buttonCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonCancel.ForeColor = System.Drawing.Color.White;
            this.buttonCancel.HotTrackBackColor = System.Drawing.Color.LightSteelBlue;
            this.buttonCancel.Location = new System.Drawing.Point(511, 5);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(89, 31);
            this.buttonCancel.TabIndex = 1;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay;
            // 
            // buttonOk
            // 
            this.buttonOk.AutomaticSize = false;
            this.buttonOk.BackColor = System.Drawing.Color.SteelBlue;
            this.buttonOk.ButtonStyle = DorteRix.Controls.Bars.ButtonStyle.Vista;
            this.buttonOk.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOk.ForeColor = System.Drawing.Color.White;
            this.buttonOk.HotTrackBackColor = System.Drawing.Color.LightSteelBlue;
            this.buttonOk.Location = new System.Drawing.Point(416, 6);
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.Size = new System.Drawing.Size(89, 31);
            this.buttonOk.TabIndex = 0;
            this.buttonOk.Text = "Ok";
            this.buttonOk.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay;
            this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(81)))), ((int)(((byte)(131)))), ((int)(((byte)(171)))));
            this.panel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel2.Location = new System.Drawing.Point(0, 477);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(610, 8);
            this.panel2.TabIndex = 5;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.Yellow;
            this.panel3.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel3.Location = new System.Drawing.Point(0, 469);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(610, 8);
            this.panel3.TabIndex = 6;
            // 
            // toolStripMenuItem6
            // 
            this.toolStripMenuItem6.Name = "toolStripMenuItem6";
            this.toolStripMenuItem6.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem6.Text = "Send all";
            // 
            // toolStripMenuItem7
            // 
            this.toolStripMenuItem7.Name = "toolStripMenuItem7";
            this.toolStripMenuItem7.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem7.Text = "Receive all";
            // 
            // toolStripMenuItem8
            // 
            this.toolStripMenuItem8.Name = "toolStripMenuItem8";
            this.toolStripMenuItem8.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem8.Text = "Send and receive all";
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(178, 6);
            // 
            // toolStripMenuItem9
            // 
            this.toolStripMenuItem9.Name = "toolStripMenuItem9";
            this.toolStripMenuItem9.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem9.Text = "Clear";
            // 
            // toolStripMenuItem10
            // 
            this.toolStripMenuItem10.Name = "toolStripMenuItem10";
            this.toolStripMenuItem10.Size = new System.Drawing.Size(181, 22);
            this.toolStripMenuItem10.Text = "Open";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(11, 4);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(128, 15);
            this.label1.TabIndex = 7;
            this.label1.Text = "  Vertical preview   ";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(132, 0);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(286, 15);
            this.label2.TabIndex = 8;
            this.label2.Text = "                 Horizontal preview                       ";
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.White;
            this.panel4.Controls.Add(this.buttonBarVertical);
            this.panel4.Controls.Add(this.label1);
            this.panel4.Location = new System.Drawing.Point(447, 12);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(153, 356);
            this.panel4.TabIndex = 9;
            // 
            // buttonBarVertical
            // 
            this.buttonBarVertical.ButtonBarPosition = DorteRix.Controls.Bars.ButtonBarPosition.Left;
            this.buttonBarVertical.CheckedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.buttonBarVertical.Dock = System.Windows.Forms.DockStyle.None;
            this.buttonBarVertical.ForeColor = System.Drawing.SystemColors.ControlText;
            this.buttonBarVertical.ImageList = this.imageList;
            this.buttonBarVertical.ImageSmallList = this.imageSmallList;
            this.buttonBarVertical.Location = new System.Drawing.Point(8, 26);
            this.buttonBarVertical.MenuPosition = DorteRix.Controls.Bars.Position.Right;
            this.buttonBarVertical.Name = "buttonBarVertical";
            this.buttonBarVertical.NumberOfDesignTimeItems = 8;
            this.buttonBarVertical.Size = new System.Drawing.Size(97, 318);
            this.buttonBarVertical.TabIndex = 0;
            this.buttonBarVertical.Text = "buttonBar2";
            // 
            // panel5
            // 
            this.panel5.BackColor = System.Drawing.Color.White;
            this.panel5.Controls.Add(this.buttonBarHorizontal);
            this.panel5.Controls.Add(this.label2);
            this.panel5.Location = new System.Drawing.Point(8, 366);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(592, 93);
            this.panel5.TabIndex = 10;
            // 
            // buttonBarHorizontal
            // 
            this.buttonBarHorizontal.CheckedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.buttonBarHorizontal.Dock = System.Windows.Forms.DockStyle.None;
            this.buttonBarHorizontal.ForeColor = System.Drawing.SystemColors.ControlText;
            this.buttonBarHorizontal.ImageList = this.imageList;
            this.buttonBarHorizontal.ImageSmallList = this.imageSmallList;
            this.buttonBarHorizontal.Location = new System.Drawing.Point(9, 33);
            this.buttonBarHorizontal.Name = "buttonBarHorizontal";
            this.buttonBarHorizontal.NumberOfDesignTimeItems = 8;
            this.buttonBarHorizontal.Size = new System.Drawing.Size(573, 37);
            this.buttonBarHorizontal.TabIndex = 0;
            this.buttonBarHorizontal.Text = "buttonBar1";
            // 
            // buttonBarButton1
            // 
            this.buttonBarButton1.Checked = true;
            this.buttonBarButton1.CheckGroupIdentifier = "GroupA";
            this.buttonBarButton1.CheckOnClick = true;
            this.buttonBarButton1.ImageIndex = 15;
            this.buttonBarButton1.Index = 0;
            this.buttonBarButton1.MenuText = "Show text";
            this.buttonBarButton1.Name = "buttonBarButton1";
            this.buttonBarButton1.Parent = this.buttonBarHorizontal;
            this.buttonBarButton1.Tag = null;
            this.buttonBarButton1.Tip = "Tip for check button 1";
            // 
            // buttonBarButton2
            // 
            this.buttonBarButton2.CheckGroupIdentifier = "GroupA";
            this.buttonBarButton2.CheckOnClick = true;
            this.buttonBarButton2.ImageIndex = 16;
            this.buttonBarButton2.Index = 1;
            this.buttonBarButton2.MenuText = "Show image";
            this.buttonBarButton2.Name = "buttonBarButton2";
            this.buttonBarButton2.Parent = this.buttonBarHorizontal;
            this.buttonBarButton2.Tag = null;
            this.buttonBarButton2.Tip = "Tip for check button 2";
            // 
            // buttonBarButton3
            // 
            this.buttonBarButton3.CheckGroupIdentifier = "GroupA";
            this.buttonBarButton3.CheckOnClick = true;
            this.buttonBarButton3.ImageIndex = 18;
            this.buttonBarButton3.Index = 2;
            this.buttonBarButton3.MenuText = "Show video";
            this.buttonBarButton3.Name = "buttonBarButton3";
            this.buttonBarButton3.Parent = this.buttonBarHorizontal;
            this.buttonBarButton3.Tag = null;
            this.buttonBarButton3.Tip = "Tip for check button 3";
            // 
            // buttonBarSeparator1
            // 
            this.buttonBarSeparator1.Index = 3;
            this.buttonBarSeparator1.Name = "buttonBarSeparator1";
            this.buttonBarSeparator1.Parent = this.buttonBarHorizontal;
            this.buttonBarSeparator1.Tag = null;
            // 
            // buttonBarButton4
            // 
            this.buttonBarButton4.CheckGroupIdentifier = null;
            this.buttonBarButton4.ImageIndex = 0;
            this.buttonBarButton4.Index = 4;
            this.buttonBarButton4.MenuText = "Connect";
            this.buttonBarButton4.Name = "buttonBarButton4";
            this.buttonBarButton4.Parent = this.buttonBarHorizontal;
            this.buttonBarButton4.Tag = null;
            this.buttonBarButton4.Text = "Connect";
            this.buttonBarButton4.Tip = "Connect to the mail server";
            // 
            // buttonBarButton5
            // 
            this.buttonBarButton5.CheckGroupIdentifier = null;
            this.buttonBarButton5.ImageIndex = 2;
            this.buttonBarButton5.Index = 5;
            this.buttonBarButton5.MenuText = "Find";
            this.buttonBarButton5.Name = "buttonBarButton5";
            this.buttonBarButton5.Parent = this.buttonBarHorizontal;
            this.buttonBarButton5.Tag = null;
            this.buttonBarButton5.Text = "Find";
            this.buttonBarButton5.Tip = "Find the specified address";
            // 
            // buttonBarButton6
            // 
            this.buttonBarButton6.CheckGroupIdentifier = null;
            this.buttonBarButton6.ImageIndex = 12;
            this.buttonBarButton6.Index = 7;
            this.buttonBarButton6.Menu = this.contextMenuStripHorizontal;
            this.buttonBarButton6.MenuText = "Send";
            this.buttonBarButton6.Name = "buttonBarButton6";
            this.buttonBarButton6.Parent = this.buttonBarHorizontal;
            this.buttonBarButton6.SubButton = true;
            this.buttonBarButton6.Tag = null;
            this.buttonBarButton6.Text = "Send";
            this.buttonBarButton6.Tip = "Send the email in the outbox";
            // 
            // contextMenuStripHorizontal
            // 
            this.contextMenuStripHorizontal.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.item1ToolStripMenuItem1,
            this.item2ToolStripMenuItem1,
            this.item3ToolStripMenuItem1,
            this.item4ToolStripMenuItem1,
            this.sendAndReceiveToolStripMenuItem,
            this.sendAndReceiveGMailToolStripMenuItem1});
            this.contextMenuStripHorizontal.Name = "contextMenuStripHorizontal";
            this.contextMenuStripHorizontal.Size = new System.Drawing.Size(210, 120);
            // 
            // item1ToolStripMenuItem1
            // 
            this.item1ToolStripMenuItem1.Name = "item1ToolStripMenuItem1";
            this.item1ToolStripMenuItem1.Size = new System.Drawing.Size(209, 22);
            this.item1ToolStripMenuItem1.Text = "Send";
            // 
            // item2ToolStripMenuItem1
            // 
            this.item2ToolStripMenuItem1.Name = "item2ToolStripMenuItem1";
            this.item2ToolStripMenuItem1.Size = new System.Drawing.Size(209, 22);
            this.item2ToolStripMenuItem1.Text = "Receive";
            // 
            // item3ToolStripMenuItem1
            // 
            this.item3ToolStripMenuItem1.Name = "item3ToolStripMenuItem1";
            this.item3ToolStripMenuItem1.Size = new System.Drawing.Size(209, 22);
            this.item3ToolStripMenuItem1.Text = "Send and Receive";
            // 
            // item4ToolStripMenuItem1
            // 
            this.item4ToolStripMenuItem1.Name = "item4ToolStripMenuItem1";
            this.item4ToolStripMenuItem1.Size = new System.Drawing.Size(206, 6);
            // 
            // sendAndReceiveToolStripMenuItem
            // 
            this.sendAndReceiveToolStripMenuItem.Name = "sendAndReceiveToolStripMenuItem";
            this.sendAndReceiveToolStripMenuItem.Size = new System.Drawing.Size(209, 22);
            this.sendAndReceiveToolStripMenuItem.Text = "Send and Receive HotMail";
            // 
            // sendAndReceiveGMailToolStripMenuItem1
            // 
            this.sendAndReceiveGMailToolStripMenuItem1.Name = "sendAndReceiveGMailToolStripMenuItem1";
            this.sendAndReceiveGMailToolStripMenuItem1.Size = new System.Drawing.Size(209, 22);
            this.sendAndReceiveGMailToolStripMenuItem1.Text = "Send and Receive GMail";
            // 
            // buttonBarSeparator2
            // 
            this.buttonBarSeparator2.Index = 6;
            this.buttonBarSeparator2.Name = "buttonBarSeparator2";
            this.buttonBarSeparator2.Parent = this.buttonBarHorizontal;
            this.buttonBarSeparator2.Tag = null;
            // 
            // buttonBarButton7
            // 
            this.buttonBarButton7.Checked = true;
            this.buttonBarButton7.CheckGroupIdentifier = "GroupA";
            this.buttonBarButton7.CheckOnClick = true;
            this.buttonBarButton7.ImageIndex = 15;
            this.buttonBarButton7.Index = 0;
            this.buttonBarButton7.MenuText = "Show text";
            this.buttonBarButton7.Name = "buttonBarButton7";
            this.buttonBarButton7.Parent = this.buttonBarVertical;
            this.buttonBarButton7.Tag = null;
            this.buttonBarButton7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.buttonBarButton7.Tip = "Tip for check button 1";
            // 
            // buttonBarButton8
            // 
            this.buttonBarButton8.CheckGroupIdentifier = "GroupA";
            this.buttonBarButton8.CheckOnClick = true;
            this.buttonBarButton8.ImageIndex = 16;
            this.buttonBarButton8.Index = 1;
            this.buttonBarButton8.MenuText = "Show image";
            this.buttonBarButton8.Name = "buttonBarButton8";
            this.buttonBarButton8.Parent = this.buttonBarVertical;
            this.buttonBarButton8.Tag = null;
            this.buttonBarButton8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.buttonBarButton8.Tip = "Tip for check button 2";
            // 
            // buttonBarButton9
            // 
            this.buttonBarButton9.CheckGroupIdentifier = "GroupA";
            this.buttonBarButton9.CheckOnClick = true;
            this.buttonBarButton9.ImageIndex = 18;
            this.buttonBarButton9.Index = 2;
            this.buttonBarButton9.MenuText = "Show video";
            this.buttonBarButton9.Name = "buttonBarButton9";
            this.buttonBarButton9.Parent = this.buttonBarVertical;
            this.buttonBarButton9.Tag = null;
            this.buttonBarButton9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.buttonBarButton9.Tip = "Tip for check button 3";
            // 
            // buttonBarSeparator3
            // 
            this.buttonBarSeparator3.Index = 3;
            this.buttonBarSeparator3.Name = "buttonBarSeparator3";
            this.buttonBarSeparator3.Parent = this.buttonBarVertical;
            this.buttonBarSeparator3.Tag = null;
            // 
            // buttonBarButton10
            // 
            this.buttonBarButton10.CheckGroupIdentifier = null;
            this.buttonBarButton10.ImageIndex = 0;
            this.buttonBarButton10.Index = 4;
            this.buttonBarButton10.MenuText = "Connect";
            this.buttonBarButton10.Name = "buttonBarButton10";
            this.buttonBarButton10.Parent = this.buttonBarVertical;
            this.buttonBarButton10.Tag = null;
            this.buttonBarButton10.Text = "Connect";
            this.buttonBarButton10.Tip = "Connect to the mail server";
            // 
            // buttonBarButton11
            // 
            this.buttonBarButton11.CheckGroupIdentifier = null;
            this.buttonBarButton11.ImageIndex = 2;
            this.buttonBarButton11.Index = 5;
            this.buttonBarButton11.MenuText = "Find";
            this.buttonBarButton11.Name = "buttonBarButton11";
            this.buttonBarButton11.Parent = this.buttonBarVertical;
            this.buttonBarButton11.Tag = null;
            this.buttonBarButton11.Text = "Find";
            this.buttonBarButton11.Tip = "Find the specified address";
            // 
            // buttonBarSeparator4
            // 
            this.buttonBarSeparator4.Index = 6;
            this.buttonBarSeparator4.Name = "buttonBarSeparator4";
            this.buttonBarSeparator4.Parent = this.buttonBarVertical;
            this.buttonBarSeparator4.Tag = null;
            // 
            // buttonBarButton12
            // 
            this.buttonBarButton12.CheckGroupIdentifier = null;
            this.buttonBarButton12.ImageIndex = 12;
            this.buttonBarButton12.Index = 7;
            this.buttonBarButton12.Menu = this.contextMenuStripVertical;
            this.buttonBarButton12.MenuText = "Send";
            this.buttonBarButton12.Name = "buttonBarButton12";
            this.buttonBarButton12.Parent = this.buttonBarVertical;
            this.buttonBarButton12.SubButton = true;
            this.buttonBarButton12.Tag = null;
            this.buttonBarButton12.Text = "Send";
            this.buttonBarButton12.Tip = "Send the email in the outbox";
            // 
            // contextMenuStripVertical
            // 
            this.contextMenuStripVertical.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.item1ToolStripMenuItem,
            this.item2ToolStripMenuItem,
            this.item3ToolStripMenuItem,
            this.item4ToolStripMenuItem,
            this.sendWithHotMailToolStripMenuItem,
            this.sendAndReceiveGMailToolStripMenuItem});
            this.contextMenuStripVertical.Name = "contextMenuStripVertical";
            this.contextMenuStripVertical.Size = new System.Drawing.Size(210, 120);
            // 
            // item1ToolStripMenuItem
            // 
            this.item1ToolStripMenuItem.Name = "item1ToolStripMenuItem";
            this.item1ToolStripMenuItem.Size = new System.Drawing.Size(209, 22);
            this.item1ToolStripMenuItem.Text = "Send";
            // 
            // item2ToolStripMenuItem
            // 
            this.item2ToolStripMenuItem.Name = "item2ToolStripMenuItem";
            this.item2ToolStripMenuItem.Size = new System.Drawing.Size(209, 22);
            this.item2ToolStripMenuItem.Text = "Receive";
            // 
            // item3ToolStripMenuItem
            // 
            this.item3ToolStripMenuItem.Name = "item3ToolStripMenuItem";
            this.item3ToolStripMenuItem.Size = new System.Drawing.Size(209, 22);
            this.item3ToolStripMenuItem.Text = "Send and Receive";
            // 
            // item4ToolStripMenuItem
            // 
            this.item4ToolStripMenuItem.Name = "item4ToolStripMenuItem";
            this.item4ToolStripMenuItem.Size = new System.Drawing.Size(206, 6);
            // 
            // sendWithHotMailToolStripMenuItem
            // 
            this.sendWithHotMailToolStripMenuItem.Name = "sendWithHotMailToolStripMenuItem";
            this.sendWithHotMailToolStripMenuItem.Size = new System.Drawing.Size(209, 22);
            this.sendWithHotMailToolStripMenuItem.Text = "Send and Receive HotMail";
            // 
            // sendAndReceiveGMailToolStripMenuItem
            // 
            this.sendAndReceiveGMailToolStripMenuItem.Name = "sendAndReceiveGMailToolStripMenuItem";
            this.sendAndReceiveGMailToolStripMenuItem.Size = new System.Drawing.Size(209, 22);
            this.sendAndReceiveGMailToolStripMenuItem.Text = "Send and Receive GMail";
            // 
            // groupBox4
            // 
            this.groupBox4.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("groupBox4.BackgroundImage")));
            this.groupBox4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.groupBox4.Controls.Add(this.groupBox1);
            this.groupBox4.Controls.Add(this.groupBox6);
            this.groupBox4.Controls.Add(this.groupBox5);
            this.groupBox4.Controls.Add(this.checkBoxAnimate);
            this.groupBox4.Location = new System.Drawing.Point(167, 5);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(272, 352);
            this.groupBox4.TabIndex = 3;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "Options";
            // 
            // groupBox1
            // 
            this.groupBox1.BackColor = System.Drawing.Color.Transparent;
            this.groupBox1.Controls.Add(this.radioButtonGradientTip);
            this.groupBox1.Controls.Add(this.radioButtonStandardTip);
            this.groupBox1.Location = new System.Drawing.Point(8, 263);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(256, 79);
            this.groupBox1.TabIndex = 9;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Tip options";
            // 
            // radioButtonGradientTip
            // 
            this.radioButtonGradientTip.AutoSize = true;
            this.radioButtonGradientTip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.radioButtonGradientTip.Checked = true;
            this.radioButtonGradientTip.Location = new System.Drawing.Point(61, 47);
            this.radioButtonGradientTip.Name = "radioButtonGradientTip";
            this.radioButtonGradientTip.Size = new System.Drawing.Size(82, 17);
            this.radioButtonGradientTip.TabIndex = 1;
            this.radioButtonGradientTip.TabStop = true;
            this.radioButtonGradientTip.Text = "Gradient tip:";
            this.radioButtonGradientTip.UseVisualStyleBackColor = true;
            // 
            // radioButtonStandardTip
            // 
            this.radioButtonStandardTip.AutoSize = true;
            this.radioButtonStandardTip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.radioButtonStandardTip.Location = new System.Drawing.Point(58, 19);
            this.radioButtonStandardTip.Name = "radioButtonStandardTip";
            this.radioButtonStandardTip.Size = new System.Drawing.Size(85, 17);
            this.radioButtonStandardTip.TabIndex = 0;
            this.radioButtonStandardTip.Text = "Standard tip:";
            this.radioButtonStandardTip.UseVisualStyleBackColor = true;
            this.radioButtonStandardTip.CheckedChanged += new System.EventHandler(this.radioButtonStandardTip_CheckedChanged);
            // 
            // groupBox6
            // 
            this.groupBox6.BackColor = System.Drawing.Color.Transparent;
            this.groupBox6.Controls.Add(this.radioButtonLargeImages);
            this.groupBox6.Controls.Add(this.radioButtonSmallImages);
            this.groupBox6.Location = new System.Drawing.Point(8, 169);
            this.groupBox6.Name = "groupBox6";
            this.groupBox6.Size = new System.Drawing.Size(256, 86);
            this.groupBox6.TabIndex = 8;
            this.groupBox6.TabStop = false;
            this.groupBox6.Text = "Image options";
            // 
            // radioButtonLargeImages
            // 
            this.radioButtonLargeImages.AutoSize = true;
            this.radioButtonLargeImages.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.radioButtonLargeImages.Checked = true;
            this.radioButtonLargeImages.Location = new System.Drawing.Point(53, 52);
            this.radioButtonLargeImages.Name = "radioButtonLargeImages";
            this.radioButtonLargeImages.Size = new System.Drawing.Size(91, 17);
            this.radioButtonLargeImages.TabIndex = 1;
            this.radioButtonLargeImages.TabStop = true;
            this.radioButtonLargeImages.Text = "Large images:";
            this.radioButtonLargeImages.UseVisualStyleBackColor = true;
            this.radioButtonLargeImages.CheckedChanged += new System.EventHandler(this.radioButtonLargeImages_CheckedChanged);
            // 
            // radioButtonSmallImages
            // 
            this.radioButtonSmallImages.AutoSize = true;
            this.radioButtonSmallImages.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.radioButtonSmallImages.Location = new System.Drawing.Point(55, 24);
            this.radioButtonSmallImages.Name = "radioButtonSmallImages";
            this.radioButtonSmallImages.Size = new System.Drawing.Size(89, 17);
            this.radioButtonSmallImages.TabIndex = 0;
            this.radioButtonSmallImages.Text = "Small images:";
            this.radioButtonSmallImages.UseVisualStyleBackColor = true;
            this.radioButtonSmallImages.CheckedChanged += new System.EventHandler(this.radioButtonSmallImages_CheckedChanged);
            // 
            // groupBox5
            // 
            this.groupBox5.BackColor = System.Drawing.Color.Transparent;
            this.groupBox5.Controls.Add(this.radioButtonShowTextLabels);
            this.groupBox5.Controls.Add(this.radioButtonSelectiveTextLabels);
            this.groupBox5.Controls.Add(this.radioButtonNoTextLabels);
            this.groupBox5.Location = new System.Drawing.Point(8, 56);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(256, 106);
            this.groupBox5.TabIndex = 7;
            this.groupBox5.TabStop = false;
            this.groupBox5.Text = "Text options:";
            // 
            // radioButtonShowTextLabels
            // 
            this.radioButtonShowTextLabels.AutoSize = true;
            this.radioButtonShowTextLabels.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.radioButtonShowTextLabels.Location = new System.Drawing.Point(39, 73);
            this.radioButtonShowTextLabels.Name = "radioButtonShowTextLabels";
            this.radioButtonShowTextLabels.Size = new System.Drawing.Size(105, 17);
            this.radioButtonShowTextLabels.TabIndex = 2;
            this.radioButtonShowTextLabels.Text = "Show text labels:";
            this.radioButtonShowTextLabels.UseVisualStyleBackColor = true;
            this.radioButtonShowTextLabels.CheckedChanged += new System.EventHandler(this.radioButtonShowTextLabels_CheckedChanged);
            // 
            // radioButtonSelectiveTextLabels
            // 
            this.radioButtonSelectiveTextLabels.AutoSize = true;
            this.radioButtonSelectiveTextLabels.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.radioButtonSelectiveTextLabels.Checked = true;
            this.radioButtonSelectiveTextLabels.Location = new System.Drawing.Point(22, 47);
            this.radioButtonSelectiveTextLabels.Name = "radioButtonSelectiveTextLabels";
            this.radioButtonSelectiveTextLabels.Size = new System.Drawing.Size(122, 17);
            this.radioButtonSelectiveTextLabels.TabIndex = 1;
            this.radioButtonSelectiveTextLabels.TabStop = true;
            this.radioButtonSelectiveTextLabels.Text = "Selective text labels:";
            this.radioButtonSelectiveTextLabels.UseVisualStyleBackColor = true;
            this.radioButtonSelectiveTextLabels.CheckedChanged += new System.EventHandler(this.radioButtonSelectiveTextLabels_CheckedChanged);
            // 
            // radioButtonNoTextLabels
            // 
            this.radioButtonNoTextLabels.AutoSize = true;
            this.radioButtonNoTextLabels.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.radioButtonNoTextLabels.Location = new System.Drawing.Point(52, 20);
            this.radioButtonNoTextLabels.Name = "radioButtonNoTextLabels";
            this.radioButtonNoTextLabels.Size = new System.Drawing.Size(92, 17);
            this.radioButtonNoTextLabels.TabIndex = 0;
            this.radioButtonNoTextLabels.Text = "No text labels:";
            this.radioButtonNoTextLabels.UseVisualStyleBackColor = true;
            this.radioButtonNoTextLabels.CheckedChanged += new System.EventHandler(this.radioButtonNoTextLabels_CheckedChanged);
            // 
            // checkBoxAnimate
            // 
            this.checkBoxAnimate.AutoSize = true;
            this.checkBoxAnimate.BackColor = System.Drawing.Color.Transparent;
            this.checkBoxAnimate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.checkBoxAnimate.Location = new System.Drawing.Point(15, 29);
            this.checkBoxAnimate.Name = "checkBoxAnimate";
            this.checkBoxAnimate.Size = new System.Drawing.Size(67, 17);
            this.checkBoxAnimate.TabIndex = 5;
            this.checkBoxAnimate.Text = "Animate:";
            this.checkBoxAnimate.UseVisualStyleBackColor = false;
            this.checkBoxAnimate.CheckedChanged += new System.EventHandler(this.checkBoxAnimate_CheckedChanged);
            // 
            // ButtonBarStyleGallaryDialog
            // 
            this.AcceptButton = this.buttonOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(610, 527);
            this.Controls.Add(this.panel4);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.panel5);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ButtonBarStyleGallaryDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "ButtonBar style gallary";
            this.groupBox2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.buttonCancel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.buttonOk)).EndInit();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.buttonBarVertical)).EndInit();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.buttonBarHorizontal)).EndInit();
            this.contextMenuStripHorizontal.ResumeLayout(false);
            this.contextMenuStripVertical.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox6.ResumeLayout(false);
            this.groupBox6.PerformLayout();
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.ResumeLayout(false);

        }
    }
}
