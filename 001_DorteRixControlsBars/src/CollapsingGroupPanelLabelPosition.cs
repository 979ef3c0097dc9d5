namespace DorteRix.Controls.Bars
{
	#region CollapsingGroupPanelLabelPosition

	/// <summary>Enumeration of possible label locations.</summary>
	public enum CollapsingGroupPanelLabelPosition
	{
		/// <summary>In the header at the top-left.</summary>
		TopLeft,
		/// <summary>In the header at the top-center.</summary>
		TopCenter,
		/// <summary>In the header at the top-right.</summary>
		TopRight,
		/// <summary>In the header at the bottom-left.</summary>
		BottomLeft,
		/// <summary>In the header at the bottom-center.</summary>
		BottomCenter,
		/// <summary>In the header at the bottom-right.</summary>
		BottomRight,
		/// <summary>At the left of the header with the text upright.</summary>
		LeftTop,
		/// <summary>At the left of the header with the text upright, middle.</summary>
		LeftCenter,
		/// <summary>At the left of the header with the text upright, bottom.</summary>
		LeftBottom,
		/// <summary>At the right of the header with the text upright.</summary>
		RightTop,
		/// <summary>At the right of the header with the text upright, middle.</summary>
		RightCenter,
		/// <summary>At the right of the header with the text upright, bottom.</summary>
		RightBottom,
	}

	#endregion
}
