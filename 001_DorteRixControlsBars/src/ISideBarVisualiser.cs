/*
 * Declares how a side bar is painted: each Paint method takes the SideBar and a Graphics and draws
 * one region, such as the header, footer, border, button background, separator, menu glyph or
 * expand button.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars {
	internal interface ISideBarVisualiser {
		Color GetFooterBackColor(SideBar sideBar);

		/// <summary>
		/// The orientation parameter is the internal four-sided enum, not Position.
		/// </summary>
		void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation);
		void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds);
		void PaintHeader(SideBar sideBar, Graphics graphics);
		void PaintFooter(SideBar sideBar, Graphics graphics);
		void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color);
		void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end);
		void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds);
	}
}
