using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Native window helpers used to show smart tag windows without taking focus.
    /// </summary>
    class Win32API
    {
        #region  Constants 

        public const int HWND_TOPMOST = -1;
        public const int SWP_NOSIZE = 0x1;
        public const int SWP_NOMOVE = 0x2;
        public const int SWP_NOACTIVATE = 0x10;
        public const int SWP_SHOWWINDOW = 0x40;

        #endregion

        #region  Methods 

        /// <summary>
        /// Moves, changes the size, position, and Z order of a child, pop-up, or top-level
        /// window. Child, pop-up, and top-level windows are ordered according to their
        /// appearance on the screen. The topmost window receives the highest rank and
        /// is the first window in the Z order.
        /// </summary>
        /// <param name="hWnd">A handle to the window.</param>
        /// <param name="hWndInsertAfter">A handle to the window to precede the positioned window in the Z order.</param>
        /// <param name="X">The new position of the left side of the window, in client coordinates.</param>
        /// <param name="Y">The new position of the top of the window, in client coordinates.</param>
        /// <param name="cx">The new width of the window, in pixels.</param>
        /// <param name="cy">The new height of the window, in pixels.</param>
        /// <param name="uFlags">The window sizing and positioning flags.</param>
        /// <returns></returns>
        /// <remarks></remarks>
        [DllImport("user32.dll")]
        public static extern bool SetWindowPos(System.IntPtr hWnd, System.IntPtr hWndInsertAfter, int X, int Y, int cx, int cy, int uFlags);

        /// <summary>
        /// Determines whether the current theme for the process is active.
        /// </summary>
        /// <returns>TRUE if the current theme for the process is active; otherwise, FALSE.</returns>
        /// <remarks></remarks>
        [DllImport("UxTheme", EntryPoint = "IsThemeActive")]
        static extern private bool IsThemeActive();

        /// <summary>
        /// Determines whether the current theme is active.
        /// </summary>
        /// <returns>True if the current theme is active; otherwise, false.</returns>
        /// <remarks></remarks>
        [DllImport("UxTheme", EntryPoint = "IsAppThemed")]
        static extern private bool IsAppThemed();

        /// <summary>
        /// HWND_TOPMOST with NOMOVE and NOSIZE keeps the current position and size, so the zero
        /// coordinates are ignored; NOACTIVATE leaves keyboard focus with the designer.
        /// </summary>
        public static void ShowWindowTopMost(System.IntPtr handle)
        {
            // show the smart tag window, places it at the top of the Z order and does not move or size it
            Win32API.SetWindowPos(handle, (System.IntPtr)Win32API.HWND_TOPMOST, 0, 0, 0, 0,
                Win32API.SWP_NOMOVE | Win32API.SWP_NOSIZE | Win32API.SWP_NOACTIVATE | Win32API.SWP_SHOWWINDOW);
        }

        /// <summary>
        /// The window is raised topmost before Visible is set, so showing it does not activate it;
        /// hiding skips the native call.
        /// </summary>
        public static void SetVisibleNoActivate(Control control, bool visible)
        {
            if (visible)
            {
                ShowWindowTopMost(control.Handle);
            }
            control.Visible = visible;
        }

        /// <summary>
        /// Returns false when the theme library calls throw, such as on systems without UxTheme,
        /// rather than raising the error.
        /// </summary>
        public static bool AreThemesEnabled()
        {
            bool enabled = false;
            try
            {
                enabled = (IsThemeActive() && IsAppThemed());
            }
            catch
            {
            }
            return enabled;
        }

        #endregion

    }

}
