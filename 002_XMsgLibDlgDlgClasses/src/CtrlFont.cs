/*
 * Builds a GDI font handle from the system message-box font, replacing its height, weight, italic,
 * underline, strikeout, face name and character set wherever the matching field is nonzero or
 * nonempty. The object owns the handle in hfont: CreateCtrlFont deletes any earlier handle before
 * making a new one, and ResetObject and Dispose delete it as well. The size is given in points and
 * turned into pixels with the desktop's vertical resolution.
 */
using System;
using System.Runtime.InteropServices;
using XMsgLib.Dlg.DlgClasses;
using System.Security.Permissions;

namespace XMsgLib.Dlg.DlgClasses
{
    internal class CtrlFont:BaseDisposable
    {
        public string fontname;// empty: use the default system font
        public int fontsize;// 0: use the default font size
        public int fontitalic;// 0 (None), 1 (italic)
        public int fontweight;// 0: default weight
        public int fontunderlined;// 0 (None), 1 (underlined)
        public int fontstrikeout;// 0 (None), 1 (strikeout)
        /// <summary>
        /// Defaults to DEFAULT_CHARSET and, unlike the other fields, is always written into the
        /// font.
        /// </summary>
        public int fontcharset = Win32.DEFAULT_CHARSET;
        public IntPtr hfont;
        public CtrlFont()
        {
            hfont = IntPtr.Zero;
            // ResetObject also sets fontname to an empty string, so CreateCtrlFont can read
            // fontname.Length on a new object.
            ResetObject();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                fontname = "";
            }
            // Runs whether disposing is true or false, so the GDI handle is deleted on either
            // path.
            ResetObject();
            base.Dispose(disposing);
        }

        public void ResetObject()
        {
            if (hfont != IntPtr.Zero)
            {
                NativeMethods.DeleteObject(hfont);
                hfont = IntPtr.Zero;
            }
            AssignFontName("");
        }

        public void AssignFontName(string newfontname)
        {
            fontname = newfontname;
        }
        [SecurityPermissionAttribute(SecurityAction.LinkDemand, UnmanagedCode = true)]
        public IntPtr CreateCtrlFont()
        {
            // Deletes the previous handle first, so repeated calls replace the font instead of
            // keeping older handles.
            if (hfont != IntPtr.Zero)
            {
                NativeMethods.DeleteObject(hfont);
                hfont = IntPtr.Zero;
            }

            IntPtr hdesktop = NativeMethods.GetDesktopWindow();
            IntPtr hdc = NativeMethods.GetWindowDC(hdesktop);// display resolution
            int screenfontsize = NativeMethods.GetDeviceCaps(hdc, (int)Win32.GetDeviceCaps.LOGPIXELSY);
            NativeMethods.ReleaseDC(hdesktop, hdc);
            
            // Points to pixels, e.g. fontsize 9 at 96 dpi gives MulDiv(9, 96, 72) = 12, negated to
            // -12 so the height means character height; fontsize 0 gives 0 and the system height
            // is kept.
            int ctrlfontsize = -NativeMethods.MulDiv(Math.Abs(fontsize), screenfontsize, 72);


            NativeMethods.NONCLIENTMETRICS ncm;
            ncm = new NativeMethods.NONCLIENTMETRICS();
            // cbSize must be filled in before the call, because SystemParametersInfoW reads it.
            ncm.cbSize = Marshal.SizeOf(ncm);
            NativeMethods.SystemParametersInfoW(
                (int)Win32.SystemParametersInfoActions.SPI_GETNONCLIENTMETRICS,
                ncm.cbSize,
                ref ncm,
                0);

            if (ctrlfontsize != 0)
            {
                ncm.lfMessageFont.lfHeight = ctrlfontsize;
            }
            if (fontweight != 0)
            {
                ncm.lfMessageFont.lfWeight = fontweight;// FW_NORMAL 400, FW_BOLD 700
            }
            if (fontitalic != 0)
            {
                ncm.lfMessageFont.lfItalic = (byte)fontitalic;
            }
            if (fontunderlined != 0)
            {
                ncm.lfMessageFont.lfUnderline = (byte)fontunderlined;
            }
            if (fontstrikeout != 0)
            {
                ncm.lfMessageFont.lfStrikeOut = (byte)fontstrikeout;
            }
            // Needs fontname to be non-null; the constructor and ResetObject set it to an empty
            // string.
            if ((fontname.Length) != 0)
            {
                ncm.lfMessageFont.lfFaceName = fontname;
            }
            ncm.lfMessageFont.lfOutPrecision = Win32.OUT_OUTLINE_PRECIS;
            ncm.lfMessageFont.lfClipPrecision = Win32.CLIP_STROKE_PRECIS;
            ncm.lfMessageFont.lfQuality = Win32.PROOF_QUALITY;
            ncm.lfMessageFont.lfCharSet = (byte)fontcharset;

            // The returned handle stays owned by this object and is deleted by the next
            // CreateCtrlFont, ResetObject or Dispose.
            hfont = NativeMethods.CreateFontIndirectW(ref ncm.lfMessageFont);
            return hfont;
        }
    }
}
