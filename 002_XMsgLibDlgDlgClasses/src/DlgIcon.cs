/*
 * Holds one icon handle, taken from an existing handle, a file type's shell icon, an icon file, or
 * an icon inside a resource file, and sends it to a window. releasehandle records whether
 * DestroyIcon must be called. ResetObject is called first by every loader and by Dispose, and it
 * destroys only icons this object owns.
 */
using System;
using System.Security.Permissions;// this is used to refer to SecurityAction.LinkDemand, UnmanagedCode = true
using System.Runtime.InteropServices;
using XMsgLib.Dlg.DlgClasses;

namespace XMsgLib.Dlg.DlgClasses
{
    internal class DlgIcon : BaseDisposable
    {
        public IntPtr hIcon;
        public bool releasehandle;
        public DlgIcon()
        {
            hIcon = IntPtr.Zero;
        }

        protected override void Dispose(bool disposing)
        {
            ResetObject();
            base.Dispose(disposing);
        }

        public void ResetObject()
        {
            if (hIcon != IntPtr.Zero)
            {
                if (releasehandle)
                {
                    NativeMethods.DestroyIcon(hIcon);
                    // The handle is cleared only when owned; a borrowed handle stays in hIcon
                    // until something replaces it.
                    hIcon = IntPtr.Zero;
                    releasehandle = false;
                }
            }
        }

        public void LoadIconFromHicon(IntPtr hNewIcon)
        {
            ResetObject();
            // The handle stays the caller's: releasehandle is false here, so it is never destroyed
            // by this object.
            hIcon = hNewIcon;
        }

        [SecurityPermissionAttribute(SecurityAction.LinkDemand, UnmanagedCode = true)]
        public IntPtr LoadIconFromFileType(string filetype)
        {
            ResetObject();
            NativeMethods.SHFILEINFO shInfo;
            shInfo = new NativeMethods.SHFILEINFO();
            // SHGFI_USEFILEATTRIBUTES lets filetype, such as an extension, name a file that does
            // not exist; the returned icon must be destroyed, so it is marked as owned.
            NativeMethods.SHGetFileInfo(filetype, Win32.FILE_ATTRIBUTE_NORMAL, ref shInfo, (uint)Marshal.SizeOf(shInfo),
                Win32.SHGFI_USEFILEATTRIBUTES | Win32.SHGFI_TYPENAME | Win32.SHGFI_ICON | Win32.SHGFI_SYSICONINDEX);
            if (shInfo.hIcon != IntPtr.Zero)
            {
                releasehandle = true;
                hIcon = shInfo.hIcon;
            }
            return shInfo.hIcon;
        }

        public IntPtr LoadIconFromIconFile(string iconfile)
        {
            ResetObject();
            hIcon = NativeMethods.LoadImage(NativeMethods.GetModuleHandle(null), 
                iconfile, (int)Win32.IMAGE_ICON,0,0,Win32.LR_LOADFROMFILE | Win32.LR_DEFAULTSIZE);
            if (hIcon != IntPtr.Zero)
            { 
                releasehandle = true;
            }
            return hIcon;
        }

        public IntPtr LoadIconFromResourceFile(string resourcefile, int iconindex)
        {
            ResetObject();
            // iconindex picks an icon inside resourcefile; a zero result, or the 1 given for a file
            // that is no executable, library or icon file, leaves the object not owning anything.
            hIcon = NativeMethods.ExtractIcon(NativeMethods.GetModuleHandle(null), resourcefile, iconindex);
            if (hIcon == new IntPtr(1)) hIcon = IntPtr.Zero;
            if (hIcon != IntPtr.Zero)
            {
                releasehandle = true;
            }
            return hIcon;
        }

        /// <summary>
        /// Sends STM_SETICON only when the window exists and the icon handle is not zero.
        /// </summary>
        public void SetIcon(IntPtr hwnd)
        {
            if (NativeMethods.WindowExists(hwnd))
            {
                if (NativeMethods.ValidPointer(hIcon))
                {
                    NativeMethods.SendMessage(hwnd,
                        Win32.STM_SETICON,
                        hIcon,
                        new IntPtr(0));
                }
            }
        }
    }
}
