/*
 * Declares how a command button is painted: a border width, a sub-button size chosen by Position,
 * background passes for the whole button, its main part and its sub-part, and then adornments.
 */
using System.Drawing;
using System.Diagnostics.CodeAnalysis;

namespace DorteRix.Controls.Bars {
	internal interface IButtonVisualiser {
		int BorderWidth { get; }

		/// <summary>
		/// Each call gives back two results, the int it returns and the Size written to offset, so
		/// a caller must read both after the call.
		/// </summary>
		int GetSubButtonSize(Position subButtonPosition, out Size offset);

		void DrawBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, CommandItemState state,
			Color backColor, Color backColorStart, Color backColorEnd);

		void DrawMainButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds,
			CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd);

		/// <summary>
		/// Takes the main part's colors as well as its own, each set given as a plain color plus a
		/// start and an end color.
		/// </summary>
		void DrawSubButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds,
			Color mainBackColor, Color mainBackColorStart, Color mainBackColorEnd, CommandItemState state,
			Color backColor, Color backColorStart, Color backColorEnd);

		void DrawAdornments(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton);
	}
}
