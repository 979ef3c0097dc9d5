/*
 * Design-time support for a collapsing group panel. Initialize keeps the panel, attaches a
 * watermark adorner through DesignerSupport using the host's BehaviorService and
 * IComponentChangeService, and registers that adorner with an AdornerSwitch that also gets the
 * selection service. When a panel is newly dropped on a form, InitializeNewComponent seeds its
 * text, border and footer-line sizes and embedded images through PropertyUtilities' design-time
 * path, which assigns through property descriptors rather than plain reflection. Dispose releases
 * the switch before the base designer.
 */
using System;
using System.Collections;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design.Behavior;

namespace DorteRix.Controls.Bars {

	class CollapsingGroupPanelDesigner : System.Windows.Forms.Design.ParentControlDesigner {
		private CollapsingGroupPanel pCollapsingGroupPanel;
		private System.Windows.Forms.Design.Behavior.Adorner pWatermarkAdorner;
		private AdornerSwitch pAdornerSwitch;

		#region Public Methods

		public override void Initialize(IComponent component) {
			base.Initialize(component);
			// The cast assumes this designer is attached only to a CollapsingGroupPanel; any other
			// component throws InvalidCastException here.
			pCollapsingGroupPanel = (CollapsingGroupPanel)component;
			// Add watermark support
			BehaviorService behaviorService = (BehaviorService)GetService(typeof(BehaviorService));
			IComponentChangeService ccs = (IComponentChangeService)GetService(typeof(IComponentChangeService));
			// These strings are property names on the panel, and InitialiseImages sets the same
			// Watermark and WatermarkBounds names, so renaming either property means updating both
			// places.
			pWatermarkAdorner = DesignerSupport.SetupWatermarkDesignerSupport(pCollapsingGroupPanel, "Watermark", "WatermarkBounds", "LockWatermark", behaviorService, ccs);
			// Add per state adorner set
			pAdornerSwitch = new AdornerSwitch(pCollapsingGroupPanel, (ISelectionService)GetService(typeof(ISelectionService)), behaviorService);
			// The adorner is held here and by the switch; Dispose releases the switch and does not
			// touch the adorner directly.
			pAdornerSwitch.AddAdorner(pWatermarkAdorner);
		}

		public override void InitializeNewComponent(IDictionary defaultValues) {
			base.InitializeNewComponent(defaultValues);
			// This runs only for a newly added panel, not when an existing form is reloaded, so
			// user edits are never overwritten.
			InitialiseText();
			InitialiseAppearance();
			InitialiseImages();
		}

		public override DesignerActionListCollection ActionLists {
			get {
				DesignerActionListCollection actionLists = new DesignerActionListCollection();
				// A new collection and action list are built on every read, so no smart-tag state
				// is kept between reads.
				actionLists.Add(new CollapsingGroupPanelDesignerActionList(pCollapsingGroupPanel));
				return actionLists;
			}
		}

		#endregion

		#region Protected Methods

		protected override void PreFilterProperties(IDictionary properties) {
			base.PreFilterProperties(properties);
			// Removing these entries hides the inherited scrolling and RightToLeft properties from
			// the property grid for this panel.
			properties.Remove("AutoScroll");
			properties.Remove("AutoScrollMargin");
			properties.Remove("AutoScrollMinSize");
			properties.Remove("RightToLeft");
		}

		protected override void Dispose(bool disposing) {
			// Exceptions from either dispose call go to ExceptionHandler.Process instead of
			// propagating to the designer host.
			try {
				if (pAdornerSwitch != null) {
					pAdornerSwitch.Dispose();
				}
				base.Dispose(disposing);
			} catch (Exception ex) {
				ExceptionHandler.Process(ex);
			}
		}

		#endregion

		#region Private Methods

		private void InitialiseText() {
			// The design-time setter compares with the current value and assigns only when it
			// differs.
			PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "HeaderText", "Header text");
			PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "FooterText", "Footer text");
			PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "FooterTextCollapsed", "Collapsed footer text");
		}

		private void InitialiseAppearance() {
			PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "HeaderBorderWidth", 1);
			PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "FooterLineHeight", 4);
		}

		private void InitialiseImages() {
			Stream stream;
			Assembly assembly = Assembly.GetAssembly(GetType());
			// The resource name is built from the designer's namespace, giving
			// DorteRix.Controls.Bars.Resources.CollapsingGroupPanelHeaderImage.png; a missing
			// resource returns null and the property is left unchanged.
			stream = assembly.GetManifestResourceStream(GetType().Namespace + ".Resources.CollapsingGroupPanelHeaderImage.png");
			if (stream != null) {
				PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "HeaderImage", Image.FromStream(stream));
			}
			stream = assembly.GetManifestResourceStream(GetType().Namespace + ".Resources.CollapsingGroupPanelFooterImage.png");
			if (stream != null) {
				PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "FooterImage", Image.FromStream(stream));
			}
			stream = assembly.GetManifestResourceStream(GetType().Namespace + ".Resources.CollapsingGroupPanelWatermark.png");
			if (stream != null) {
				PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "Watermark", Image.FromStream(stream));
				// Bounds are computed only after Watermark is set, because CreateNewBounds reads
				// the panel's Watermark together with its BodyBounds.
				PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "WatermarkBounds", pCollapsingGroupPanel.WatermarkLocator.CreateNewBounds(pCollapsingGroupPanel.Watermark, pCollapsingGroupPanel.BodyBounds));
			}
		}

		#endregion
	}

}
