/*
 * Represents rectangle sides as bit flags that combine with OR, and converts a Position to its
 * side or its opposite side, with UndefinedSide for any other position.
 */
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class RectangleEdge 
	{
		public const int Top		= 1;
		public const int Bottom		= 2;
		public const int Left		= 4;
		public const int Right		= 8;
		public const int All		= 15; // Top | Bottom | Left | Right;
		public const int UndefinedSide = -1;

		public static int SubItemPositionToSide(Position subItemPosition)
		{
			int side = UndefinedSide;
			switch(subItemPosition)
			{
				case Position.Top :		
					side = Top;
					break;
				case Position.Bottom :	
					side = Bottom;
					break;
				case Position.Left :	
					side = Left;
					break;
				case Position.Right :	
					side = Right;
					break;
			}
			return side;
		}

		public static int SubItemPositionToOppositeSide(Position subItemPosition)
		{
			int side = UndefinedSide;
			switch(subItemPosition)
			{
				case Position.Top :		
					side = Bottom;
					break;
				case Position.Bottom :	
					side = Top;
					break;
				case Position.Left :	
					side = Right;
					break;
				case Position.Right :	
					side = Left;
					break;
			}
			return side;
		}
		
		public static int ExcludeSide(int side)
		{
			if (side == UndefinedSide)
				return All;
			// Clears the given side's bit from All; for example Left gives 15 & ~4 = 11, which is
			// Top | Bottom | Right. UndefinedSide excludes nothing.
			return All & (~side);
		}
	}
}
