using System;
using System.Reflection;
using System.Runtime.ExceptionServices;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Raises the events of the controls and their items.
   /// </summary>
   internal static class EventUtilities
   {
      #region Methods

      /// <summary>
      /// Calls every handler of the event with the sender and the event data; nothing happens
      /// when no handler is attached. The data is an object because some of the event-data
      /// classes do not derive from EventArgs.
      /// </summary>
      /// <param name="eventName">The name of the event, for diagnostics.</param>
      /// <param name="handler">The event's delegate, or null.</param>
      /// <param name="sender">The object that raises the event.</param>
      /// <param name="args">The event data.</param>
      public static void FireEvent(string eventName, Delegate handler, object sender, object args)
      {
         if (handler != null)
         {
            try
            {
               handler.DynamicInvoke(new object[] { sender, args });
            }
            catch (TargetInvocationException exception)
            {
               // A handler's own exception is passed on with its stack trace, not the reflection
               // wrapper, so the caller reports what the handler really threw.
               ExceptionDispatchInfo.Capture(exception.InnerException).Throw();
            }
         }
      }

      #endregion
   }
}
