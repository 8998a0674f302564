/*
 * Keeps a table of DlgIcon slots indexed by icon id and maps the icon bits of a message-box style
 * to a slot. Each loader picks its slot from the style and returns zero, doing nothing, when the
 * id is outside 0..ICON_ID_COUNT-1. SetIcon and SetUserIcon use dwStyle and isuserdefined to
 * decide whether a slot's icon is sent to a window.
 */
using System;
using System.Security.Permissions;// this is used to refer to SecurityAction.LinkDemand, UnmanagedCode = true

namespace XMsgLib.Dlg.DlgClasses
{
    internal class DlgIcons
    {
        public int dwStyle;
        public DlgIcon[] dlgicon;

        /// <summary>
        /// Index checks compare with FixedValues.ICON_ID_COUNT rather than this count, so the array
        /// needs at least that many slots.
        /// </summary>
        protected int IconCount;// Number of icons
        public DlgIcons(int IconCount)
        {
            this.IconCount = IconCount;
            dlgicon = new DlgIcon[IconCount];
            for (int i = 0; i < IconCount; i++)
            {
                dlgicon[i] = new DlgIcon();
            }
        }

        private int TargetStyleToIconId(int dwTargetStyle)
        {
            // Only the icon bits are kept, e.g. a style of 0x0034 becomes 0x0030 and maps to the
            // exclamation slot.
            dwTargetStyle &= Win32.MB_ICONMASK;
            int iconid;
            switch (dwTargetStyle)
            {
                case Win32.MB_USERICON:// 0x0080
                    iconid = FixedValues.ICON_ID_USER;
                    break;
                case Win32.MB_ICONINFORMATION:// 0x0040
                    iconid = FixedValues.ICON_ID_ASTERISK;
                    break;
                case Win32.MB_ICONWARNING:// 0x0030
                    iconid = FixedValues.ICON_ID_EXCLAMATION;
                    break;
                case Win32.MB_ICONQUESTION:// 0x0020
                    iconid = FixedValues.ICON_ID_QUESTION;
                    break;
                case Win32.MB_ICONSTOP:// 0x0010
                    iconid = FixedValues.ICON_ID_HAND;
                    break;
                // A style without icon bits, or with an unlisted combination, gives
                // ICON_ID_INVALID.
                default:
                    iconid = FixedValues.ICON_ID_INVALID;
                    break;
            }
            return iconid;
        }

        public void LoadIconFromHicon(int dwTargetStyle, IntPtr hIcon)
        {
            int iconid = TargetStyleToIconId(dwTargetStyle);
            // Ids outside the table are ignored without an error.
            if (iconid >= 0 && iconid < FixedValues.ICON_ID_COUNT)
            {
                dlgicon[iconid].LoadIconFromHicon(hIcon);
            }
        }

        public IntPtr LoadIconFromIconFile(int dwTargetStyle, string iconfile)
        {
            IntPtr hIcon = IntPtr.Zero;
            int iconid = TargetStyleToIconId(dwTargetStyle);
            if (iconid >= 0 && iconid < FixedValues.ICON_ID_COUNT)
            {
                hIcon = dlgicon[iconid].LoadIconFromIconFile(iconfile);
            }
            return hIcon;
        }

        [SecurityPermissionAttribute(SecurityAction.LinkDemand, UnmanagedCode = true)]
        public IntPtr LoadIconFromFileType(int dwTargetStyle, string filetype)
        {
            IntPtr hIcon = IntPtr.Zero;
            int iconid = TargetStyleToIconId(dwTargetStyle);
            if (iconid >= 0 && iconid < FixedValues.ICON_ID_COUNT)
            {
                hIcon = dlgicon[iconid].LoadIconFromFileType(filetype);
            }
            return hIcon;
        }

        public IntPtr LoadIconFromResourceFile(int dwTargetStyle, string resourcefile, int iconindex)
        {
            IntPtr hIcon = IntPtr.Zero;
            int iconid = TargetStyleToIconId(dwTargetStyle);
            if (iconid >= 0 && iconid < FixedValues.ICON_ID_COUNT)
            {
                hIcon = dlgicon[iconid].LoadIconFromResourceFile(resourcefile, iconindex);
            }
            return hIcon;
        }

        public int SetUserIcon(IntPtr hwnd)
        {
            int iconid = FixedValues.ICON_ID_USER;
            // When icons are not user defined, the user slot's owned icon is destroyed instead of
            // being shown.
            if (isuserdefined)
            {
                dlgicon[iconid].SetIcon(hwnd);
            }
            else
            {
                dlgicon[iconid].ResetObject();
            }
            return iconid;
        }

        public int SetIcon(IntPtr hwnd)
        {
            int iconid = TargetStyleToIconId(dwStyle);
            // The user slot is always sent; any other slot only when isuserdefined is true.
            if ((iconid == FixedValues.ICON_ID_USER) || (iconid >= 0 && iconid < FixedValues.ICON_ID_COUNT && isuserdefined==true))
            {
                dlgicon[iconid].SetIcon(hwnd);
            }
            return iconid;
        }

        /// <summary>
        /// Set by the caller; chooses between the icons loaded here and the ones left unsent.
        /// </summary>
        public bool isuserdefined;
    }
}
