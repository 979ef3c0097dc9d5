/*
 * Builds one form holding a button bar, side bar, task bar, command button, command link, super
 * panel and collapsing group panel, joining each item to its bar by setting Parent.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars.Example
{
   /// <summary>
   /// A host form holding each control of the library the way a caller's designer code does.
   /// </summary>
   public class ExampleForm : Form
   {
      private ButtonBar buttonBar1;
      private ButtonBarButton buttonBarButton1;
      private ButtonBarSeparator buttonBarSeparator1;
      private ButtonBarButton buttonBarButton2;
      private SideBar sideBar1;
      private SideBarItem sideBarItem1;
      private SideBarItem sideBarItem2;
      private TaskBar taskBar1;
      private TaskBarItem taskBarItem1;
      private TaskBarItem taskBarItem2;
      private CommandButton commandButton1;
      private CommandLink commandLink1;
      private SuperPanel superPanel1;
      private CollapsingGroupPanel collapsingGroupPanel1;

      public ExampleForm()
      {
         InitializeComponent();
      }

      /// <summary>
      /// SuspendLayout holds layout until ResumeLayout, so the docked bars are arranged once after
      /// every control is added.
      /// </summary>
      private void InitializeComponent()
      {
         this.buttonBar1 = new ButtonBar();
         this.buttonBarButton1 = new ButtonBarButton();
         this.buttonBarSeparator1 = new ButtonBarSeparator();
         this.buttonBarButton2 = new ButtonBarButton();
         this.sideBar1 = new SideBar();
         this.sideBarItem1 = new SideBarItem();
         this.sideBarItem2 = new SideBarItem();
         this.taskBar1 = new TaskBar();
         this.taskBarItem1 = new TaskBarItem();
         this.taskBarItem2 = new TaskBarItem();
         this.commandButton1 = new CommandButton();
         this.commandLink1 = new CommandLink();
         this.superPanel1 = new SuperPanel();
         this.collapsingGroupPanel1 = new CollapsingGroupPanel();
         this.SuspendLayout();

         this.buttonBar1.Dock = DockStyle.Top;
         this.buttonBar1.Name = "buttonBar1";
         this.buttonBarButton1.Text = "Open";
         this.buttonBarButton1.Parent = this.buttonBar1;
         this.buttonBarSeparator1.Parent = this.buttonBar1;
         this.buttonBarButton2.Text = "Save";
         this.buttonBarButton2.Parent = this.buttonBar1;

         this.sideBar1.Dock = DockStyle.Left;
         this.sideBar1.Name = "sideBar1";
         this.sideBarItem1.Text = "Mail";
         this.sideBarItem1.Parent = this.sideBar1;
         this.sideBarItem2.Text = "Calendar";
         this.sideBarItem2.Parent = this.sideBar1;

         this.taskBar1.Location = new Point(220, 60);
         this.taskBar1.Size = new Size(200, 140);
         this.taskBar1.Name = "taskBar1";
         this.taskBarItem1.Text = "New document";
         this.taskBarItem1.Parent = this.taskBar1;
         this.taskBarItem2.Text = "Print";
         this.taskBarItem2.Parent = this.taskBar1;

         this.commandButton1.Location = new Point(440, 60);
         this.commandButton1.Size = new Size(120, 30);
         this.commandButton1.Text = "Command";
         this.commandLink1.Location = new Point(440, 100);
         this.commandLink1.Size = new Size(120, 24);
         this.commandLink1.Text = "Link";

         this.superPanel1.Location = new Point(220, 220);
         this.superPanel1.Size = new Size(340, 120);
         this.superPanel1.Name = "superPanel1";

         this.collapsingGroupPanel1.Location = new Point(220, 350);
         this.collapsingGroupPanel1.Size = new Size(340, 120);
         this.collapsingGroupPanel1.Name = "collapsingGroupPanel1";
         this.collapsingGroupPanel1.HeaderText = "Details";

         this.ClientSize = new Size(600, 490);
         this.Controls.Add(this.collapsingGroupPanel1);
         this.Controls.Add(this.superPanel1);
         this.Controls.Add(this.commandLink1);
         this.Controls.Add(this.commandButton1);
         this.Controls.Add(this.taskBar1);
         this.Controls.Add(this.sideBar1);
         this.Controls.Add(this.buttonBar1);
         this.Text = "DorteRix Controls Bars example";
         this.ResumeLayout(false);
      }
   }
}
