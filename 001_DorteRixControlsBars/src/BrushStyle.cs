using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	#region BrushStyle

	/// <summary>Specifies the style of the brush used to draw on a CollapsingGroupPanel.</summary>
	public enum BrushStyle
	{
		/// <summary>The solid color supplied by the brush property will be used to color the header.</summary>
		Solid,
		/// <summary>The brush property will be used to draw a gradient across the header.</summary>
		Linear,
		/// <summary>A standard Windows Vista style brush will be used with the colors supplied by the brushs primary colors.</summary>
		Vista,
		/// <summary>A brush specifically designed for Windows XP style gradients.</summary>
		Modern,
		/// <summary>A brush with a fast fade and a long streaky end, where the middle of the gradient inside the object, not as a percentage of the objects bounds.</summary>
		StreakyQuarter,
		/// <summary>A brush that draws as if lighting is striking the object from a 45 degree angle.</summary>
		Exterior,
		/// <summary>A brush with a fast fade and a long streaky end, where the middle of the gradient inside the object, not as a percentage of the objects bounds.</summary>
		Streaky3Quarters,
		/// <summary>A small edge with a light color that draws around the items bounds, simulating a bevel-like effect.</summary>
		Edge,
		/// <summary>A brush specifically designed for replicating the visual appearance of Microsoft Office 2007 control surfaces.</summary>
		Office2007,
	}

	#endregion
}
