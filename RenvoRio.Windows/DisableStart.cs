using System;
using System.Runtime.InteropServices;

namespace RenvoRio.Windows
{
    public class DisableStart
    {
        // Disable / Enable “Start-button”
        [DllImport("user32", EntryPoint = "FindWindowEx")]
        private static extern IntPtr FindWindowEx(IntPtr hWnd1, IntPtr hWnd2, string lpsz1, string lpsz2);

        [DllImport("user32", EntryPoint = "EnableWindow")]
        private static extern bool EnableWindow(IntPtr hwnd, bool fEnable);

        // Vars
        [MarshalAs(UnmanagedType.LPWStr)]
        string vbNullString = null;
        [MarshalAs(UnmanagedType.LPWStr)]
        string shellCmd = "Shell_TrayWnd";
        [MarshalAs(UnmanagedType.LPWStr)]
        string strButton = "Button";
        IntPtr lHwnd = IntPtr.Zero;

        /// <summary>
        /// disable or enable the “Start” button.
        /// </summary>
        /// <param name="bEnable">enable the “Start” button it's should be true.</param>
        public void EnableStartMenuButton(bool bEnable)
        {
            // Finds the top-level taskbar window by class name; the null title matches any title.
            // If no taskbar exists this yields IntPtr.Zero.
            lHwnd = FindWindowEx(IntPtr.Zero, IntPtr.Zero, shellCmd, vbNullString);
            // Searches the taskbar's children for the first "Button" class window; the taskbar
            // handle must come first, so this order is required.
            lHwnd = FindWindowEx(lHwnd, IntPtr.Zero, strButton, vbNullString);
            // The return value reports the prior disabled state, not success, so it is ignored.
            EnableWindow(lHwnd, bEnable);
        }
    }
}
