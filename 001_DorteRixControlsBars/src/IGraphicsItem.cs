/*
 * Declares a drawable item with bounds, an owning BarItem, selection and focus state, a tip, a
 * cursor and a hit test, drawing, and an operation lookup that returns an object for a requested
 * Type.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics.CodeAnalysis;

namespace DorteRix.Controls.Bars {
	/// <summary>图形部分</summary>
	internal interface IGraphicsItem {
		Rectangle Bounds { get; }
		BarItem Item { get; }
		bool Selectable { get; }
		bool Focusable { get; }
		bool Focused { get; set; }
		string Tip { get; }

		object GetOperation(Type requiredOperationType);
		Cursor GetCursor(Point mouseLocation);
		bool ContainsPoint(Point point);

		void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics);
	}
}
