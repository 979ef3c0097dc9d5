using System;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Switches mouse-up processing of a control off while a click is being distributed or a
   /// drop-down menu is open. An up event or a mouse leave that arrives meanwhile is held back and
   /// delivered to the owner when the switch is turned on again.
   /// </summary>
   internal class MouseUpEnableSwitch
   {
      #region Fields

      private IMouseEventProcessor pOwner;
      private bool pEnabled = true;
      private bool pUpEventPending;
      private bool pMouseLeavePending;

      #endregion

      #region Constructor

      public MouseUpEnableSwitch(IMouseEventProcessor owner)
      {
         pOwner = owner;
         // The switch is the only consumer of the owner's leave processing, so every leave goes
         // through OnMouseLeave.
         pOwner.MouseLeave += new EventHandler(OnMouseLeave);
      }

      #endregion

      #region Properties

      /// <summary>
      /// Turning the switch on delivers the held-back up event first and then the held-back
      /// leave, unless the owner is being disposed.
      /// </summary>
      public bool Enabled
      {
         get { return pEnabled; }
         set
         {
            pEnabled = value;
            if (pEnabled)
            {
               ProcessPendingEvents();
            }
         }
      }

      #endregion

      #region Methods

      /// <summary>
      /// Asks for the owner's up processing. While the switch is on it runs at once; while it is
      /// off it waits until the switch is turned on.
      /// </summary>
      public void SetUpEventPending()
      {
         pUpEventPending = true;
         if (pEnabled)
         {
            ProcessPendingEvents();
         }
      }

      private void OnMouseLeave(object sender, EventArgs e)
      {
         try
         {
            pMouseLeavePending = true;
            if (pEnabled)
            {
               ProcessPendingEvents();
            }
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      private void ProcessPendingEvents()
      {
         // The flags are cleared before the owner is called, so an owner that toggles the switch
         // again does not get the same event twice.
         bool upEventPending = pUpEventPending;
         bool mouseLeavePending = pMouseLeavePending;
         pUpEventPending = false;
         pMouseLeavePending = false;

         if (pOwner.IsDispose)
         {
            return;
         }
         if (upEventPending)
         {
            pOwner.ProcessUpEvent();
         }
         if (mouseLeavePending)
         {
            pOwner.ProcessOnMouseLeaveEvent();
         }
      }

      #endregion
   }
}
