/*
 * Forwards a parent form's Shown and FormClosing events to the handlers supplied for a control,
 * even when the control is not yet on a form. FindForm walks up the Parent chain to the topmost
 * ancestor below a Form and sets pForm as a side effect, which both the constructor and
 * OnParentChanged rely on. When a form is found, the handlers are subscribed at once. Otherwise
 * the top ancestor's ParentChanged event is watched, and the walk is repeated each time it fires.
 * Detach removes both kinds of subscription.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars {
	internal class ParentFormEventGenerator {
		// -------------------------------------------------------------------------
		private Form pForm = null;
		/// <summary>
		/// Either handler may be null; its form event is then never subscribed.
		/// </summary>
		private EventHandler pFormShownEventHandler = null;
		private FormClosingEventHandler pFormClosingEventHandler = null;
		private Control pControl = null;
		/// <summary>
		/// This is the top ancestor whose ParentChanged is being watched, or null when nothing is
		/// watched.
		/// </summary>
		private Control pCurrentParentControl = null;

		// -------------------------------------------------------------------------
		public Form Form{get {return pForm;}}

		// -------------------------------------------------------------------------
		public ParentFormEventGenerator(Control control, EventHandler formLoadedEventHandler, FormClosingEventHandler formClosingEventHandler) {
			pControl = control;
			pFormShownEventHandler = formLoadedEventHandler;
			pFormClosingEventHandler = formClosingEventHandler;	

			// -------------------------------------------------------------------------
			Control current = FindForm(control);

			// pForm was set just now by FindForm.
			if (pForm != null) {
				AttachToParentFormEvents();
			}
			else {
				// If the control has no parent at all, current is the control itself, so its own
				// ParentChanged is watched.
				AttachToCurrentParentChangedEvent(current);
			}
		}
		
		// -------------------------------------------------------------------------
		public void Detach() {
			DetachFromCurrentParentChangedEvent();
			DetachFromParentFormEvents();
		}

		// -------------------------------------------------------------------------
		private void OnParentChanged(object sender, EventArgs e) {
			// FindForm overwrites pForm on every parent change.
			Control current = FindForm(pControl);

			if (pForm != null) {
				// Detach from current parent, we found the parent form.
				DetachFromCurrentParentChangedEvent();
				AttachToParentFormEvents();
			}
			else {
				// Switch current parent.
				AttachToCurrentParentChangedEvent(current);
			}
		}

		// -------------------------------------------------------------------------
		private void AttachToCurrentParentChangedEvent(Control current) {
			// Unsubscribing first ensures that only one ancestor is watched at a time.
			DetachFromCurrentParentChangedEvent();
			pCurrentParentControl = current;
			pCurrentParentControl.ParentChanged += new EventHandler(OnParentChanged);
		}

		// -------------------------------------------------------------------------
		private void DetachFromCurrentParentChangedEvent() {
			if (pCurrentParentControl != null) {
				// A new delegate over the same method and target compares equal to the subscribed
				// one, so this removal works.
				pCurrentParentControl.ParentChanged -= new EventHandler(OnParentChanged);	
			}
			pCurrentParentControl = null;
		}

		// -------------------------------------------------------------------------
		private void AttachToParentFormEvents() {
			if (pForm != null) {
				// Form loaded event.
				if (pFormShownEventHandler != null) {
					// Make sure that we don't attach the same event handler twice, even in the unlikely
					// event that this method is called twice.
					pForm.Shown -= pFormShownEventHandler;
					// Removing a delegate that was never added does nothing, so remove-then-add
					// always leaves exactly one subscription.
					pForm.Shown += pFormShownEventHandler;
				}

				// Form closing event.
				if (pFormClosingEventHandler != null) {
					// Make sure that we don't attach the same event handler twice, even in the unlikely
					// event that this method is called twice.
					pForm.FormClosing -= pFormClosingEventHandler;
					pForm.FormClosing += pFormClosingEventHandler;
				}
			}
		}

		// -------------------------------------------------------------------------
		private void DetachFromParentFormEvents() {
			if (pForm != null) {
				// Form loaded event.
				if (pFormShownEventHandler != null) {
					pForm.Shown -= pFormShownEventHandler;
				}

				// Form closing event.
				if (pFormClosingEventHandler != null) {
					pForm.FormClosing -= pFormClosingEventHandler;
				}
			}
		}

		// -------------------------------------------------------------------------
		private Control FindForm(Control control) {
			Control current = control;
			// The walk stops at the child of the first Form ancestor, or at the root. For a Button
			// in a Panel on a Form, it moves from Button to Panel and returns Panel.
			while (current.Parent != null && !(current.Parent is Form)) {
				current = current.Parent;
			}
			// as gives null when the walk ended at a root that is not inside a Form.
			pForm = current.Parent as Form;
			return current;
		}
		
	}
}
