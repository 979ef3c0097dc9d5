using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
  /// <summary>
  /// Borderless pop-out form that borrows a panel from a SideBar. It hands the panel back when the
  /// form loses focus or Escape is pressed.
  /// </summary>
  public class SideBarPanelHostWindow : Form
  {
    /// <summary>
    /// Gap in pixels on each side between the form edge and the hosted panel.
    /// </summary>
    private const int pMargin = 5;

    private Panel pHostedPanel;
    private SideBar pSideBar;
    private System.ComponentModel.IContainer components;

    internal SideBarPanelHostWindow(SideBar sideBar, Panel hostedPanel)
    {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();

      pHostedPanel = hostedPanel;
      pSideBar = sideBar;

      // All background painting happens in OnPaint, which fills the whole client area, so the
      // separate erase step is not needed.
      SetStyle(ControlStyles.UserPaint, true);
      SetStyle(ControlStyles.AllPaintingInWmPaint, true);

      Point pt = Point.Empty;

      if (sideBar.Dock == DockStyle.Right)
      {
        // The window is ExpandedWidth - 2 + 10 wide, so this X puts its right edge at
        // Padding.Left. Example: Padding.Left 0 and ExpandedWidth 200 give X -208 and width 208.
        pt = sideBar.PointToScreen(new Point(sideBar.Padding.Left - (sideBar.ExpandedWidth - 2) - 10, sideBar.PanelBounds.Top));
      }
      else
      {
        //
        // When sideBar.Dock == DockStyle.Left:
        //
        // The sideBar.ExpandedWidth - 2 is necessary because the host SideBar object clips the top of the panel it's showing by 1px 
        // and the bottom by 1px, so the panel is effectively 2px short in height ... so we compensate by compressing the host 
        // window by 2px. Works fine. :)
        //
        pt = sideBar.PointToScreen(new Point(sideBar.Width - sideBar.Padding.Right, sideBar.PanelBounds.Top));
      }

      Left = pt.X;
      Top = pt.Y - 1;
      // Example: ExpandedWidth 200 gives a 208px window holding a 198px panel, with 5px on either
      // side.
      Width = pMargin + sideBar.ExpandedWidth - 2 + pMargin;
      Height = pMargin + sideBar.PanelBounds.Height + pMargin;

      BackColor = sideBar.Color;

      // Adding the panel here takes it out of the SideBar's controls, because a control has only
      // one parent.
      Controls.Add(pHostedPanel);
      pHostedPanel.Visible = true;
      pHostedPanel.Left = pMargin;
      pHostedPanel.Top = pMargin;
      pHostedPanel.Width = sideBar.ExpandedWidth - 2;
      pHostedPanel.Height = sideBar.PanelBounds.Height;
    }

    #region Private methods

    /// <summary>
    /// Returns the panel to the SideBar, hidden. This must run before Close, because disposing a
    /// form also disposes its child controls.
    /// </summary>
    internal void DetachHostedPanel()
    {
      Controls.Remove(pHostedPanel);
      pHostedPanel.Visible = false;
      pSideBar.Controls.Add(pHostedPanel);
    }

    #endregion Private methods

    #region Event handler overrides

    protected override bool ProcessDialogKey(Keys keyData)
    {
      // Stays false if handling throws, so the key is reported as unhandled.
      bool success = false;

      try
      {
        //
        // Test for the escape key pressed and abort handling if true.
        //
        if (keyData == Keys.Escape)
        {
          // Detach first so the panel is not closed and disposed along with the form.
          DetachHostedPanel();
          Close();

          //
          // No further processing of key messages is required.
          //
          success = true;
        }
        else
        {
          //
          // Process all other keys using the base form processing.
          //
          success = base.ProcessDialogKey(keyData);
        }
      }
      catch (Exception exc)
      {
        ExceptionHandler.Process(exc);
      }

      return success;
    }

    protected override void OnPaint(PaintEventArgs e)
    {
      try
      {
        base.OnPaint(e);

        Rectangle gradientRect = new Rectangle(0, 0, Width, Height);
        // Both factors are 0.6, so the whole rectangle is a uniform 60% mix toward the SideBar
        // colour rather than a visible gradient.
        LinearGradientBrush gradientBrush = new LinearGradientBrush(gradientRect, Color.White, pSideBar.Color, 90F);
        Blend blend = new Blend();
        blend.Positions = new float[] { 0, 1 };
        blend.Factors = new float[] { 0.6F, 0.6F };

        gradientBrush.Blend = blend;

        e.Graphics.FillRectangle(gradientBrush, gradientRect);

        Pen gradientPen = new Pen(Color.FromArgb(100, 0, 0, 0), 1);

        // Width - 1 and Height - 1 keep the one-pixel outline inside the client area.
        e.Graphics.DrawRectangle(gradientPen, 0, 0, Width - 1, Height - 1);
        // Drawn one pixel outside the hosted panel on every side. DrawRectangle covers Width + 1
        // pixels, so this rectangle reaches Left + Width.
        e.Graphics.DrawRectangle(gradientPen, new Rectangle(pHostedPanel.Left - 1, pHostedPanel.Top - 1, pHostedPanel.Width + 1, pHostedPanel.Height + 1));
        gradientPen.Dispose();
        gradientBrush.Dispose();
      }
      catch (Exception exc)
      {
        ExceptionHandler.Process(exc);
      }
    }

    protected override void OnDeactivate(EventArgs e)
    {
      try
      {
        base.OnDeactivate(e);
        // Clicking anywhere outside the pop-out deactivates it, which gives the panel back and
        // closes the window.
        DetachHostedPanel();
        Close();
      }
      catch (Exception exc)
      {
        ExceptionHandler.Process(exc);
      }
    }

    protected override void Dispose(bool disposing)
    {
      try
      {
        if (disposing && components != null)
        {
          components.Dispose();
        }
        base.Dispose(disposing);
      }
      catch (Exception exc)
      {
        ExceptionHandler.Process(exc);
      }
    }

    #endregion Event handler overrides

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.SuspendLayout();
      // 
      // SideBarPanelHostWindow
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(342, 313);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
      this.Name = "SideBarPanelHostWindow";
      this.ShowInTaskbar = false;
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
      this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
      this.Text = "SideBarPanelHostWindow";
      this.ResumeLayout(false);

    }
    #endregion Windows Form Designer generated code
  }
}
