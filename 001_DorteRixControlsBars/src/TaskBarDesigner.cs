/*
 * Specialises the bar designer for TaskBar and TaskBarItem, adding watermark editing, starting
 * images and a trimmed property list. Initialize runs the base first, then builds a watermark
 * adorner tied to the Watermark, WatermarkBounds and WatermarkLocked properties. It registers that
 * adorner with an AdornerSwitch given the selection and behavior services. Dispose disposes that
 * switch before the base designer.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;
using System.ComponentModel.Design;
using System.Drawing;
using System.Reflection;
using System.IO;

namespace DorteRix.Controls.Bars
{
    internal class TaskBarDesigner : BarDesigner<TaskBar, TaskBarItem>, IDisposable
    {
        #region Public Methods

        /// <summary>
        /// The direct cast throws for anything but a TaskBar. Services are fetched after
        /// base.Initialize, on which the designer's GetService depends.
        /// </summary>
        public override void Initialize(IComponent component)
        {
            base.Initialize(component);

            pTaskBar = (TaskBar)component;
            BehaviorService behaviorService = (BehaviorService)GetService(typeof(BehaviorService));
            IComponentChangeService componentChangeService = (IComponentChangeService)GetService(typeof(IComponentChangeService));

            pWatermarkAdorner = DesignerSupport.SetupWatermarkDesignerSupport(pTaskBar, "Watermark", "WatermarkBounds", "WatermarkLocked", behaviorService, componentChangeService);
            
            pAdornerSwitch = new AdornerSwitch(pTaskBar, (ISelectionService)GetService(typeof(ISelectionService)), behaviorService);
            pAdornerSwitch.AddAdorner(pWatermarkAdorner);
        }

        /// <summary>
        /// Runs for a newly created task bar, not for one loaded from a document. Each default
        /// image comes from an embedded resource and is skipped if the resource is absent.
        /// WatermarkBounds is set after Watermark because CreateNewBounds reads the new Watermark.
        /// </summary>
        public override void InitializeNewComponent(IDictionary defaultValues)
        {
            base.InitializeNewComponent(defaultValues);

            Stream stream;
            Assembly assembly = Assembly.GetAssembly(GetType());
            stream = assembly.GetManifestResourceStream(GetType().Namespace + ".Resources.TaskBarWatermarkDefault.png");
            if (stream != null)
            {
                PropertyUtilities.SetDesignTimePropertyValue(pTaskBar, "Watermark", Image.FromStream(stream));
                PropertyUtilities.SetDesignTimePropertyValue(pTaskBar, "WatermarkBounds", pTaskBar.WatermarkLocator.CreateNewBounds(pTaskBar.Watermark, pTaskBar.BodyBounds));
            }

            stream = assembly.GetManifestResourceStream(GetType().Namespace + ".Resources.TaskBarTitleImageDefault.png");
            if (stream != null)
            {
                PropertyUtilities.SetDesignTimePropertyValue(pTaskBar, "TitleImage", Image.FromStream(stream));
            }
        }

        public override DesignerActionListCollection ActionLists
        {
            get
            {
                // Returns null instead of a collection if building the action list throws.
                DesignerActionListCollection designerActionListCollection = null;
                try
                {
                    designerActionListCollection = new DesignerActionListCollection();
                    designerActionListCollection.Add(new TaskBarDesignerActionList(this, pTaskBar));
                }
                catch (Exception exception)
                {
                    ExceptionHandler.Process(exception);
                }

                return designerActionListCollection;
            }
        }

        /// <summary>
        /// These properties are dropped from what the designer exposes for the task bar, so they
        /// don't appear in the property grid.
        /// </summary>
        protected override void PreFilterProperties(IDictionary properties)
        {
            base.PreFilterProperties(properties);

            properties.Remove("AutoScroll");
            properties.Remove("AutoScrollMargin");
            properties.Remove("AutoScrollMinSize");
            properties.Remove("MinimumSize");
            properties.Remove("MaximumSize");
        }

        #endregion

        #region Protected Methods

        /// <summary>
        /// The adorner switch is disposed before the base designer; exceptions are reported, not
        /// thrown.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                pAdornerSwitch.Dispose();

                base.Dispose(disposing);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        #endregion

        #region Instance Variables

        private Adorner pWatermarkAdorner;
        private TaskBar pTaskBar;
        private AdornerSwitch pAdornerSwitch;

        #endregion
    }
}
