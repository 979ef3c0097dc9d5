/*
 * Declares mouse leave and button-up processing, a MouseLeave event and a dispose flag.
 */
using System;

namespace DorteRix.Controls.Bars {
	internal interface IMouseEventProcessor {
		bool IsDispose { get; }
		event EventHandler MouseLeave;
		void ProcessOnMouseLeaveEvent();
		void ProcessUpEvent();
	}
}
