/*
 * Carries the ButtonBarButton an event concerns; only this assembly can create it.
 */
namespace DorteRix.Controls.Bars
{
	public class ButtonBarButtonEventArgs
	{
		private ButtonBarButton pButton;

		public ButtonBarButton Button
		{
			get
			{
				return pButton;
			}
		}

		internal ButtonBarButtonEventArgs(ButtonBarButton button)
		{
			pButton = button;
		}
	}
}
