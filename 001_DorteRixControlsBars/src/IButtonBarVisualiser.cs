using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	#region IButtonBarVisualiser

	/// <summary>Interface for a definition for a ButtonBarVisualiser that visualises a ButtonBar.</summary>
	internal interface IButtonBarVisualiser
	{
		#region Methods

		/// <summary>Attaches the specified ButtonBar to the visualiser.</summary>
		/// <param name="buttonBar">ButtonBar to be attached.</param>
		void AttachButtonBar(ButtonBar buttonBar);

		/// <summary>Initialises the visualiser to get ready to draw the ButtonBar.</summary>
		void Initialise();

		/// <summary>Draws the background of the attached ButtonBar.</summary>
		/// <param name="graphics">Graphics interface to the attached ButtonBar.</param>
		/// <param name="buttonBar">ButtonBar to be drawn.</param>
		void DrawBackground(Graphics graphics, ButtonBar buttonBar);
		/// <summary>Draws a ButtonBarButton.</summary>
		/// <param name="graphics">Graphics interface to the attached ButtonBar.</param>
		/// <param name="button">CommandButton to be drawn.</param>
		void DrawButton(Graphics graphics, ButtonBarButton button);
		/// <summary>Draws a ButtonBarButton's dropspot.</summary>
		/// <param name="graphics">Graphics interface to the attached ButtonBar.</param>
		/// <param name="button">ButtonBarButton that owns the sub button.</param>
		void DrawSubButton(Graphics graphics, ButtonBarButton button);
		/// <summary>Draws a ButtonBarSeparator.</summary>
		/// <param name="graphics">Graphics interface to the attached ButtonBar.</param>
		/// <param name="button">ButtonBarSeparator to be drawn.</param>
		void DrawSeparator(Graphics graphics, ButtonBarSeparator button);
		/// <summary>Draws a ButtonBarOverflowIndicatorGraphicsItem graphics item.</summary>
		/// <param name="graphics">Graphics interface to the attached ButtonBar.</param>
		/// <param name="graphicsItem">ButtonBarOverflowIndicatorGraphicsItem to be drawn.</param>
		void DrawOverflowIndicator(Graphics graphics, ButtonBarOverflowIndicatorGraphicsItem graphicsItem);

		#endregion

		#region Properties

		/// <summary>Thickness of the vertical/horizontal gutter due to the background.</summary>
		int TopGutter
		{
			// Pixels between the bar's top or left edge and its buttons.
			get;
		}
		/// <summary>Thickness of the vertical/horizontal gutter due to the background.</summary>
		int BottomGutter
		{
			// Pixels between the bar's bottom or right edge and its buttons.
			get;
		}
		/// <summary>Distance from the edge of the ButtonBar between the background and buttons.</summary>
		int ButtonGutter
		{
			// Added between the edge of the bar and the buttons along the bar.
			get;
		}
		/// <summary>Gap or spacing between individual buttons.</summary>
		int ButtonSpacing
		{
			// Zero places neighbouring buttons edge to edge.
			get;
		}
		/// <summary>Height/width of a ButtonBarSeparator.</summary>
		int SeparatorDimension
		{
			// Size of a separator along the bar's direction of layout.
			get;
		}
		/// <summary>Height or width of overflow indicator.</summary>
		int ButtonOverflowIndicatorDimension
		{
			// Size of the overflow indicator along the bar's direction of layout.
			get;
		}
		/// <summary>Flag as to whether the overflow indicator is at the end in the graphicsitems.</summary>
		bool OverflowIndicatorAtEnd
		{
			// When true the overflow indicator comes after the buttons in the graphics items.
			get;
		}

		#endregion
	}

	#endregion
}
