/*
 * Shows a control's designer adorners only while that control is selected. Adorners are collected
 * with AddAdorner, the constructor subscribes to selection changes, and each change adds all of
 * them to, or removes them from, the behaviour service. Dispose unsubscribes and takes them out
 * again if they are shown.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;
using System.Collections.Generic;

namespace DorteRix.Controls.Bars
{
    class AdornerSwitch : IDisposable
    {

        #region  Fields 

        Control pControl;

        List<Adorner> pAdorners;

        ISelectionService pSelectionService;

        BehaviorService pBehaviourService;

        /// <summary>
        /// True while the adorners sit in the behaviour service; it stops them being added twice or
        /// removed when they were never added.
        /// </summary>
        bool pAdornersAdded;

        #endregion

        #region  Constructors 

        public AdornerSwitch(Control control, ISelectionService selectionService, BehaviorService behaviourService)
        {
            pSelectionService = selectionService;
            pBehaviourService = behaviourService;
            pControl = control;
            pAdorners = new List<Adorner>();
            pSelectionService.SelectionChanged += OnSelectionChanged;
        }

        #endregion

        #region  Methods 

        /// <summary>
        /// An adorner added while the control is already selected is not shown until the control is
        /// deselected and then selected again.
        /// </summary>
        public void AddAdorner(Adorner adorner)
        {
            pAdorners.Add(adorner);
        }

        public void Dispose()
        {
            try {
                // remove event handler
                pSelectionService.SelectionChanged -= OnSelectionChanged;
                // remove adorners
                if (pAdornersAdded)
                {
                    // Detaches only when attached, so the behaviour service is never asked to
                    // remove adorners it does not hold.
                    DetachAdornersFromBehaviourService();
                }
                pAdorners.Clear();
                pAdorners = null;
            } catch (Exception ex) {
                ExceptionHandler.Process(ex);
            }
        }

        void OnSelectionChanged(object sender, EventArgs args)
        {
            // Checks only the exact control passed to the constructor, so selecting a child or a
            // parent of it counts as not selected.
            if (pSelectionService.GetComponentSelected(pControl))
            {
                if (!pAdornersAdded)
                {
                    pAdornersAdded = true;
                    AttachAdornersToBehaviourService();
                }
            }
            else
            {
                if (pAdornersAdded)
                {
                    pAdornersAdded = false;
                    DetachAdornersFromBehaviourService();
                }
            }
        }

        private void AttachAdornersToBehaviourService()
        {
            foreach (Adorner adorner in pAdorners)
            {
                pBehaviourService.Adorners.Add(adorner);
            }
        }

        private void DetachAdornersFromBehaviourService()
        {
            foreach (Adorner adorner in pAdorners)
            {
                pBehaviourService.Adorners.Remove(adorner);
            }
        }

        #endregion

    }

}
