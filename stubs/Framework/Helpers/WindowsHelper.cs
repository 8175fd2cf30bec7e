// Stand-in for the maker's window helper (LorlaVel.VSFramework.WindowsHelper), which the repository
// does not hold: finds the RMS POS window and its children through user32 on Windows. Where user32 is
// missing (Mono on Linux) no window is found and the empty handle comes back.
using System;
using System.Runtime.InteropServices;

namespace LorlaVel.VSFramework
{
    public static class WindowsHelper
    {
        public static IntPtr FindWindow(string className, string windowName)
        {
            try
            {
                return NativeMethods.FindWindow(className, windowName);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return IntPtr.Zero;
            }
        }

        public static IntPtr FindChildWindow(IntPtr parent, string className)
        {
            if (parent == IntPtr.Zero)
                return IntPtr.Zero;
            try
            {
                return NativeMethods.FindWindowEx(parent, IntPtr.Zero, className, null);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return IntPtr.Zero;
            }
        }

        public static bool SetForegroundWindow(IntPtr hwnd)
        {
            try
            {
                return hwnd != IntPtr.Zero && NativeMethods.SetForegroundWindow(hwnd);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return false;
            }
        }

        public static IntPtr SetFocus(IntPtr hwnd)
        {
            try
            {
                return hwnd == IntPtr.Zero ? IntPtr.Zero : NativeMethods.SetFocus(hwnd);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                return IntPtr.Zero;
            }
        }

        private static class NativeMethods
        {
            [DllImport("user32.dll", CharSet = CharSet.Unicode)]
            public static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

            [DllImport("user32.dll", CharSet = CharSet.Unicode)]
            public static extern IntPtr FindWindowEx(IntPtr parent, IntPtr childAfter, string className, string windowName);

            [DllImport("user32.dll")]
            [return: MarshalAs(UnmanagedType.Bool)]
            public static extern bool SetForegroundWindow(IntPtr hwnd);

            [DllImport("user32.dll")]
            public static extern IntPtr SetFocus(IntPtr hwnd);
        }
    }
}
