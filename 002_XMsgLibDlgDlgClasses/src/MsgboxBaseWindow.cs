/*
 * Wraps an existing window handle and caches its parent, title, window and client rectangles,
 * position relative to the parent, and the monitor it is on. AssignHWnd clears the cache and
 * refills it through RequeryWindow only when the window exists. PositionWindow moves the window,
 * optionally relative to its monitor's origin, and queries it again so the cache follows. The size
 * getters read the rectangles again on each call.
 */
using System;
using System.Text;
using System.Runtime.InteropServices.ComTypes;
using XMsgLib.Dlg.DlgClasses;
using System.Runtime.InteropServices;
using System.Security.Permissions;// this is used to refer to SecurityAction.LinkDemand, UnmanagedCode = true

namespace XMsgLib.Dlg.DlgClasses
{
    internal class MsgboxBaseWindow : BaseDisposable
    {
        public IntPtr hwnd;
        public IntPtr hParent;
        internal NativeMethods.RECT rect;
        internal NativeMethods.RECT clientrect;
        public string windowtext = "";
        internal NativeMethods.POINT parentpos;
        internal NativeMethods.MONITORINFOEX monitorinfo;

        //------------------------------------------------------------------------
        public MsgboxBaseWindow()
        {
            hwnd = IntPtr.Zero;
            hParent=IntPtr.Zero;
            rect = new NativeMethods.RECT();
            clientrect = new NativeMethods.RECT();

            parentpos = new NativeMethods.POINT();
            monitorinfo = new NativeMethods.MONITORINFOEX();
        }

        protected override void Dispose(bool disposing)
        {
            ResetObject();
            base.Dispose(disposing);
        }

        private void ResetObject()
        {
            // Only the handles and text are cleared; the rectangles and monitor data keep their
            // last values, and the window itself is not destroyed.
            hwnd = IntPtr.Zero;
            hParent = IntPtr.Zero;
            windowtext = "";
        }
        [SecurityPermissionAttribute(SecurityAction.LinkDemand, UnmanagedCode = true)]
        public virtual void AssignHWnd(IntPtr hWindow)
        {
            ResetObject();
            // For a window that does not exist, hwnd stays zero and nothing is queried.
            if (NativeMethods.WindowExists(hWindow))
            {
                hwnd = hWindow;
                RequeryWindow();
            }
        }
        [SecurityPermissionAttribute(SecurityAction.LinkDemand, UnmanagedCode = true)]
        public void RequeryWindow()
        {
            hParent = NativeMethods.GetParent(hwnd);
            int windowTextLength= NativeMethods.GetWindowTextLength(hwnd);
            // One extra character for the terminating null; the capacity is passed as the buffer
            // size.
            StringBuilder windowTextBuilder = new StringBuilder(windowTextLength + 1);
            NativeMethods.GetWindowText(hwnd, windowTextBuilder, windowTextBuilder.Capacity);
            windowtext = windowTextBuilder.ToString();

            NativeMethods.GetWindowRect(hwnd, ref rect);// window rectangle in screen coordinates
            NativeMethods.GetClientRect(hwnd, ref clientrect);// client rectangle
            parentpos.x = rect.left;
            parentpos.y = rect.top;
            // Turns the window's top-left corner into client coordinates of the parent.
            NativeMethods.ScreenToClient(hParent, ref parentpos);// position relative to the parent window

            // The nearest monitor is used, so a window partly or fully off screen still gets a
            // monitor.
            IntPtr hmonitor = NativeMethods.MonitorFromWindow(hwnd, (uint)Win32.MonitorFromWindow.MONITOR_DEFAULTTONEAREST);
            // cbSize must be set first so that GetMonitorInfoW fills the extended structure with
            // the device name.
            monitorinfo.cbSize = Marshal.SizeOf(monitorinfo);
            NativeMethods.GetMonitorInfoW(hmonitor, ref monitorinfo);
        }

        public int GetWidth()
        {
            NativeMethods.GetWindowRect(hwnd, ref rect);
            // Counts both edges, e.g. left 100 and right 400 give 301.
            return Math.Abs(rect.right - rect.left) + 1;
        }
        public int GetHeight()
        {
            NativeMethods.GetWindowRect(hwnd, ref rect);
            return Math.Abs(rect.bottom - rect.top) + 1;
        }
        public int GetClientWidth()
        {
            NativeMethods.GetClientRect(hwnd, ref clientrect);
            return Math.Abs(clientrect.right - clientrect.left) + 1;
        }
        public int GetClientHeight()
        {
            NativeMethods.GetClientRect(hwnd, ref clientrect);
            return Math.Abs(clientrect.bottom - clientrect.top) + 1;
        }

        [SecurityPermissionAttribute(SecurityAction.LinkDemand, UnmanagedCode = true)]
        public void PositionWindow(int X, int Y, int Width, int Height, uint uFlags, int RelativeToDisplay)
        {
            NativeMethods.POINT dmpos = new NativeMethods.POINT(0, 0);
            // with RelativeToDisplay != 0 the position is taken relative to the monitor the window is on
            if (RelativeToDisplay != 0)
            {
                NativeMethods.DEVMODE dm;
                dm = new NativeMethods.DEVMODE();
                dm.dmSize = (short)Marshal.SizeOf(dm);
                // The monitor's current display settings give its position on the desktop, e.g. a
                // monitor at 1920,0 moves X = 50 to 1970.
                NativeMethods.EnumDisplaySettingsW(monitorinfo.szDeviceName, Win32.ENUM_CURRENT_SETTINGS, ref dm);
                dmpos.x = dm.dmPositionX;
                dmpos.y = dm.dmPositionY;
            }
            // uFlags decides which of position and size are applied and how the z-order is
            // treated.
            NativeMethods.SetWindowPos(hwnd, IntPtr.Zero, X + dmpos.x, Y + dmpos.y, Width, Height, uFlags);
            // Refreshes the cache so rect, parentpos and monitorinfo match the new position.
            RequeryWindow();
        }
    }
}
