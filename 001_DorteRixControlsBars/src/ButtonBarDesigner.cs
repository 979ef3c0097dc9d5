/*
 * Design-time support for a ButtonBar. Initialize keeps the edited bar so the smart-tag list and
 * style handling can reach it. ActionLists builds a new collection holding one
 * ButtonBarDesignerActionList on every read; if that throws, the shared handler gets the error and
 * whatever was built, possibly null, is returned. OnStyleApplied reinitialises the bar's
 * visualiser so its cached brushes and pens take the new colours.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.ComponentModel;
    using System.ComponentModel.Design;

    //
    // BUTTON BAR DESIGNER
    //
    internal class ButtonBarDesigner : BarDesigner<ButtonBar, ButtonBarItem>, IDisposable
    {
        private ButtonBar pButtonBar;

        #region Initialize(IComponent component)
        //
        // METHOD: Initialize
        //
        public override void Initialize(System.ComponentModel.IComponent component)
        {
            base.Initialize(component);
            pButtonBar = (ButtonBar) component;
        }
        #endregion

        //
        // PROPERTIES
        //
        #region ActionLists
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                DesignerActionListCollection actionLists = null;

                try
                {
                    actionLists = new DesignerActionListCollection();
                    actionLists.Add(new ButtonBarDesignerActionList(this, pButtonBar));
                }
                catch (Exception exception)
                {
                    ExceptionHandler.Process(exception);
                }

                return actionLists;
            }
        }
        #endregion

        protected override void OnStyleApplied()
        {
            pButtonBar.Visualiser.Initialise();
        }
    }
}
