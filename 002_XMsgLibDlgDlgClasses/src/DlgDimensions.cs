/*
 * Works out the layout of a message dialog: the positions of the icon, message text, text input
 * box, check box and button bar, and the minimum, maximum and optimal client sizes. Callers first
 * pass in the fixed parts through EnableIcon and the Set methods, several of which enlarge
 * DlgClientMinDimensions. They then call CalculateDimensions, which measures the dialog font on
 * the message window's device context. Three rounds follow: margins and minimum size, maximum size
 * from the monitor or a user limit, and finally word-wrapping of the text and the final positions.
 * Because the rounds read the values passed in, every setter must be called before
 * CalculateDimensions.
 */
using System;
using XMsgLib.Dlg.DlgClasses;
using System.Security.Permissions;
using System.IO;

namespace XMsgLib.Dlg.DlgClasses
{
    internal class DlgDimensions : BaseDisposable
    {
        private NativeMethods.SIZE StdUnit;// font unit
        private NativeMethods.TEXTMETRIC tm;// text metrics
        /// <summary>
        /// Valid only while CalculateDimensions runs; GetMaxStringWidth and OptimizeMsgRectangle
        /// measure text with it.
        /// </summary>
        private IntPtr hDC;            // device context of the window, temporary

        private NativeMethods.SIZE MonitorDimensions;// Monitor size (available area)
        internal NativeMethods.SIZE MsgOptDimensions;// optimal text field size (see CalculateDimensions)

        /// <summary>
        /// Largest and smallest text area, derived from the client limits minus margins and the
        /// controls above and below the text.
        /// </summary>
        private NativeMethods.SIZE MsgMaxDimensions;
        private NativeMethods.SIZE MsgMinDimensions;
        private NativeMethods.SIZE DlgClientMaxDimensions;// maximum client window size
        internal NativeMethods.SIZE DlgClientMinDimensions;// Minimum client window size
        internal NativeMethods.SIZE DlgClientOptDimensions;// optimal client window size

        internal NativeMethods.SIZE TextInputDimensions;// The text input box size

        // Other numerical values
        private int MaxStringWidth;
        /// <summary>
        /// Upper limit for the wrapped text width: the average character width, at least 6, times
        /// MaxAvgCharsUnwrapped.
        /// </summary>
        private int MaxMsgWidthFont;
        /// <summary>
        /// Fractions of the monitor applied by SetMonitorDimensions, so they must be changed before
        /// it is called.
        /// </summary>
        public double MonitorEffectWidth = FixedValues.MONITOR_EFFECT_WIDTH;
        public double MonitorEffectHeight = FixedValues.MONITOR_EFFECT_HEIGHT;

        public int MaxAvgCharsUnwrapped = FixedValues.MAX_AVG_CHARS_UNWRAPPED;

        private NativeMethods.SIZE IconSize;

        internal NativeMethods.SIZE IconPos;
        internal NativeMethods.SIZE MsgPos;
        internal NativeMethods.SIZE ToolPos;
        internal NativeMethods.SIZE ChkboxPos;
        internal NativeMethods.SIZE TextInputPos;

        /// <summary>
        /// Pixel margins and gaps along the x axis, filled in by PreCalculateDimensions.
        /// </summary>
        private int hzt_LeftMargin;
        private int hzt_RightMargin;
        private int hzt_IconToMsg;
        private int hzt_TotalBtnWidth;
        private int hzt_BtnMarginLeft;
        private int hzt_BtnMarginRight;

        private int vrt_TopMargin;
        private int vrt_HRefHeight;// link height
        private int vrt_BtnHeight;
        private int vrt_ChkboxHeight;
        public int vrt_BtnMarginTop;
        private int vrt_BtnMarginBottom;
        public int vrt_ToolHeight;// =  vrt_BtnHeight + vrt_BtnMarginTop + vrt_BtnMarginBottom;

        /// <summary>
        /// Set to the font's internal leading in the first round and removed again in the final
        /// round when the text is short.
        /// </summary>
        private int vrt_IconShift = 0;// value may be positive or negative
        private int vrt_MsgShift = 0;

        private int vrt_MsgMarginBottom;

        //------------------------------------------------------------------------
        public DlgDimensions()
        {
            StdUnit = new NativeMethods.SIZE(0, 0);// Font unit
            tm = new NativeMethods.TEXTMETRIC();// text metrics
            MonitorDimensions = new NativeMethods.SIZE(0, 0);// Monitor Size (available)
            MsgMaxDimensions = new NativeMethods.SIZE(0, 0);
            MsgMinDimensions = new NativeMethods.SIZE(0, 0);
            MsgOptDimensions = new NativeMethods.SIZE(0, 0);// optimal text field size
            DlgClientMaxDimensions = new NativeMethods.SIZE(0, 0);// maximum client window size
            DlgClientMinDimensions = new NativeMethods.SIZE(0, 0);// Minimum client window size
            DlgClientOptDimensions = new NativeMethods.SIZE(0, 0);// optimal client window size
            TextInputDimensions = new NativeMethods.SIZE(0, 0);// The text input box size
            IconSize = new NativeMethods.SIZE(0, 0);
            IconPos = new NativeMethods.SIZE(0, 0);
            MsgPos = new NativeMethods.SIZE(0, 0);
            ToolPos = new NativeMethods.SIZE(0, 0);
            ChkboxPos = new NativeMethods.SIZE(0, 0);
            TextInputPos = new NativeMethods.SIZE(0, 0);
        }

        protected override void Dispose(bool disposing)
        {
            ResetObject();
            base.Dispose(disposing);
        }

        public void ResetObject()
        {
        }

        public void EnableIcon(bool enabled)
        {
            if (enabled)
            {
                // The icon is always laid out as 32 by 32 pixels.
                IconSize.cx = 32;
                IconSize.cy = 32;
            }
            else
            {
                IconSize.cx = 0;
                IconSize.cy = 0;    
            }
            // Adds to the minimum size, so each call adds again; calling it twice counts the icon
            // twice.
            DlgClientMinDimensions.cx += IconSize.cx;
            DlgClientMinDimensions.cy += IconSize.cy;
        }

        public void SetHRefCtrlHeight(int h)
        {
            vrt_HRefHeight = h;// link height
            DlgClientMinDimensions.cy += h;
        }
        public void SetBtnHeight(int h)
        {
            vrt_BtnHeight = h;
            DlgClientMinDimensions.cy += h;
        }
        public void SetTextInputDimensions(int w, int h)
        {
            TextInputDimensions.cx = w;
            TextInputDimensions.cy = h;
        }
        public void SetChkboxHeight(int h)
        {
            vrt_ChkboxHeight = h;
            DlgClientMinDimensions.cy += h;
        }
        public void SetTotalBtnWidth(int w)
        {
            hzt_TotalBtnWidth = w;
            // Takes the larger value rather than the sum, because the buttons share one row.
            DlgClientMinDimensions.cx = Math.Max(DlgClientMinDimensions.cx, w);
        }
        public void SetMonitorDimensions(int cx, int cy)
        {
            // e.g. a 1920 pixel wide work area with a factor of 0.9 gives 1728.
            MonitorDimensions.cx = (int)(cx * MonitorEffectWidth);
            MonitorDimensions.cy = (int)(cy * MonitorEffectHeight);
        }

        public void CalculateDimensions(string msg, IntPtr hMsgHWnd, IntPtr hfont, int dlgmaxsizex, int dlgmaxsizey)
        {
            // The font is selected into the window's device context so the metrics and
            // measurements match the text font; it is restored and the context released at the
            // end.
            hDC = NativeMethods.GetWindowDC(hMsgHWnd);
            IntPtr hOldfont = IntPtr.Zero;

            if (hfont != IntPtr.Zero)
            {
                hOldfont = NativeMethods.SelectObject(hDC, hfont);
            }

            NativeMethods.SIZE dlgmaxsize;
            dlgmaxsize.cx = dlgmaxsizex;// user defined limit value
            dlgmaxsize.cy = dlgmaxsizey;

            NativeMethods.GetTextMetrics(hDC, out tm);// text metrics
            StdUnit.cx = tm.tmAveCharWidth;
            StdUnit.cy = tm.tmAscent-tm.tmInternalLeading;// ascent minus internal leading

            // e.g. an average width of 7 and MaxAvgCharsUnwrapped of 80 give 560 pixels.
            MaxMsgWidthFont = Math.Max(6, tm.tmAveCharWidth) * MaxAvgCharsUnwrapped;

            // Order matters: the first round sets MsgPos and the margins that the maximum uses,
            // the maximum gives the text limits used for wrapping, and the last round uses
            // MsgOptDimensions.
            PreCalculateDimensions();// first round
            CalculateMsgMaxDimensions(dlgmaxsize);// calculate the maximum client size
            OptimizeMsgRectangle(msg);// Calculate the optimal text size

            PostCalculateDimensions();// final round

            if (hOldfont != IntPtr.Zero)
            {
                NativeMethods.SelectObject(hDC, hOldfont);
            }
            NativeMethods.ReleaseDC(hMsgHWnd, hDC);
        }
        private void PreCalculateDimensions()// First Round
        {
            // Two average character widths, clamped to 26..52; an average width of 7 gives 14,
            // which becomes 26, and 30 gives 60, which becomes 52.
            hzt_LeftMargin = Math.Min(52, Math.Max(26, (int)(StdUnit.cx * 2.0)));
            IconPos.cx = hzt_LeftMargin;
            // The gap between icon and text is at least the width of a vertical scroll bar.
            hzt_IconToMsg = Math.Max(NativeMethods.GetSystemMetrics((int)Win32.SystemMetric.SM_CXVSCROLL), (int)(StdUnit.cx * 0.2));
            MsgPos.cx = hzt_LeftMargin + IconSize.cx + hzt_IconToMsg;
            hzt_RightMargin = Math.Min(52, Math.Max(NativeMethods.GetSystemMetrics((int)Win32.SystemMetric.SM_CXVSCROLL), (int)(StdUnit.cx * 0.8)));      
            ToolPos.cx = 0;
            hzt_BtnMarginLeft = hzt_LeftMargin;
            hzt_BtnMarginRight = hzt_RightMargin;

            // Room for the button row plus its side margins.
            DlgClientMinDimensions.cx = Math.Max(DlgClientMinDimensions.cx, hzt_TotalBtnWidth + hzt_BtnMarginLeft + hzt_BtnMarginRight);

            // width of at least 4 characters
            DlgClientMinDimensions.cx = Math.Max(DlgClientMinDimensions.cx, tm.tmAveCharWidth * 4);
            // Room for the input box plus both margins and half the icon width.
            DlgClientMinDimensions.cx = Math.Max(DlgClientMinDimensions.cx,
                TextInputDimensions.cx + hzt_LeftMargin + (int)(IconSize.cx * 0.5) + hzt_RightMargin);

            vrt_TopMargin = Math.Min(32, Math.Max(NativeMethods.GetSystemMetrics((int)Win32.SystemMetric.SM_CYHSCROLL), (int)(StdUnit.cy * 0.6)));
            // e.g. 23 pixel buttons give a top margin of 6 and a bottom margin of 9, so
            // vrt_ToolHeight is 38.
            vrt_BtnMarginTop = Math.Min(20, (int)(vrt_BtnHeight * 0.3));
            vrt_BtnMarginBottom = Math.Min(30, (int)(vrt_BtnHeight * 0.4));
            // tool bar height
            vrt_ToolHeight = vrt_BtnHeight + vrt_BtnMarginTop + vrt_BtnMarginBottom;
                        
            // Moves the icon down by the internal leading so it lines up with the glyphs rather
            // than the top of the line cell.
            vrt_IconShift = tm.tmInternalLeading;
            vrt_MsgShift = 0;
            
            IconPos.cy = vrt_TopMargin + vrt_HRefHeight + vrt_IconShift;
            MsgPos.cy = vrt_TopMargin + vrt_HRefHeight + vrt_MsgShift;

            // minimum window height calculation
            vrt_MsgMarginBottom = Math.Min(32, Math.Max(NativeMethods.GetSystemMetrics((int)Win32.SystemMetric.SM_CYHSCROLL), (int)(StdUnit.cy * 0.5)));      
            // Minimum height adds everything stacked from top to bottom, with room for one text
            // line.
            DlgClientMinDimensions.cy = Math.Max(DlgClientMinDimensions.cy,
                MsgPos.cy + TextInputDimensions.cy + vrt_ChkboxHeight + vrt_ToolHeight + tm.tmHeight + tm.tmInternalLeading + tm.tmExternalLeading + vrt_MsgMarginBottom);
         }
      
        private void CalculateMsgMaxDimensions(NativeMethods.SIZE dlgmaxsize)// Second round
        {
            DlgClientMaxDimensions.cx = MonitorDimensions.cx;// monitor width
            // A positive limit caps the monitor width, a negative one fixes the width at its
            // absolute value for both minimum and maximum, and zero keeps the monitor width.
            if (dlgmaxsize.cx > 0)
            {
                DlgClientMaxDimensions.cx = Math.Min(dlgmaxsize.cx, DlgClientMaxDimensions.cx);
            }
            else if (dlgmaxsize.cx != 0)// fixed width
            {
                DlgClientMaxDimensions.cx = Math.Abs(dlgmaxsize.cx);
                DlgClientMinDimensions.cx = Math.Abs(dlgmaxsize.cx);
            }
            
            // The maximum is never allowed below the minimum.
            DlgClientMaxDimensions.cx = Math.Max(DlgClientMaxDimensions.cx, DlgClientMinDimensions.cx);
            MsgMaxDimensions.cx = DlgClientMaxDimensions.cx - MsgPos.cx - hzt_RightMargin;
          
            DlgClientMaxDimensions.cy = MonitorDimensions.cy;// monitor height
            if (dlgmaxsize.cy > 0)
            {
                DlgClientMaxDimensions.cy = Math.Min(dlgmaxsize.cy, DlgClientMaxDimensions.cy);
            }
            else if (dlgmaxsize.cy != 0)// fixed height
            {
                DlgClientMaxDimensions.cy = Math.Abs(dlgmaxsize.cy);
                DlgClientMinDimensions.cy = Math.Abs(dlgmaxsize.cy);
            }

            // When the content cannot fit, the input box shrinks by the overflow, at least 16
            // pixels, but not below zero; e.g. a 100 high box with 40 overflow becomes 60.
            if (DlgClientMinDimensions.cy > DlgClientMaxDimensions.cy)
            {
                if (TextInputDimensions.cy > 0)
                {
                    int newTextInputHeight = Math.Max(0, TextInputDimensions.cy - Math.Max(16,
                        DlgClientMinDimensions.cy - DlgClientMaxDimensions.cy));
                    DlgClientMinDimensions.cy -= TextInputDimensions.cy + newTextInputHeight;
                    TextInputDimensions.cy = newTextInputHeight;
                }

                // The minimum height is then pulled down to the maximum.
                DlgClientMinDimensions.cy = DlgClientMaxDimensions.cy;

            }
            else
            {
                DlgClientMaxDimensions.cy = Math.Max(DlgClientMaxDimensions.cy, DlgClientMinDimensions.cy);
            }

            // Text height limit is whatever remains after the controls above and below the text.
            MsgMaxDimensions.cy = DlgClientMaxDimensions.cy - vrt_ToolHeight - TextInputDimensions.cy
                - vrt_ChkboxHeight - MsgPos.cy - vrt_MsgMarginBottom;

            DlgClientMinDimensions.cx = Math.Min(DlgClientMinDimensions.cx, DlgClientMaxDimensions.cx);
            // The text gets the same slack as the client, e.g. client max 800, min 300 and text
            // max 700 give a text min of 200.
            MsgMinDimensions.cx = MsgMaxDimensions.cx - (DlgClientMaxDimensions.cx - DlgClientMinDimensions.cx);
            DlgClientMinDimensions.cy = Math.Min(DlgClientMinDimensions.cy, DlgClientMaxDimensions.cy);
            MsgMinDimensions.cy = MsgMaxDimensions.cy - (DlgClientMaxDimensions.cy - DlgClientMinDimensions.cy);
         }

        private int GetMaxStringWidth(string msg)
        {
            // DT_CALCRECT only measures; without DT_WORDBREAK each line is measured unwrapped.
            uint uFormat = Win32.DT_CALCRECT | Win32.DT_EXPANDTABS | Win32.DT_EXTERNALLEADING | Win32.DT_NOPREFIX;
            NativeMethods.RECT rc = new NativeMethods.RECT(0, 0, 0, 0);
            int maxWidth = 0;

            // Each line is measured on its own, giving the width of the widest line; an empty
            // message yields no lines and a width of 0.
            StringReader sr = new StringReader(msg);
            string readLine;
            while ((readLine = sr.ReadLine()) != null)
            {
                rc.left = 0;
                rc.top = 0;
                rc.bottom = 0;
                rc.right = MsgMaxDimensions.cx;
                NativeMethods.DrawText(hDC, readLine, -1, ref rc, uFormat);
                maxWidth = Math.Max(maxWidth, rc.right);
            }
            return maxWidth;
        }

        private void OptimizeMsgRectangle(string msg)// second round calculation
        {
            // At least three average character widths, so an empty message still gets a width.
            MaxStringWidth = Math.Max(tm.tmAveCharWidth * 3, GetMaxStringWidth(msg));

            NativeMethods.RECT rc;
            rc.left = 0;
            rc.top = 0;
            rc.bottom = 0;
            rc.right = Math.Min(MaxStringWidth + tm.tmMaxCharWidth, MaxMsgWidthFont);
            rc.right = Math.Min(rc.right, MsgMaxDimensions.cx);// maximum width of the line
            rc.right = Math.Max(rc.right, MsgMinDimensions.cx);// minimum width
         
            uint uFormat = Win32.DT_CALCRECT | Win32.DT_WORDBREAK | Win32.DT_EXPANDTABS | Win32.DT_NOPREFIX;
            // With DT_WORDBREAK the measurement keeps the given width and moves rc.bottom to the
            // height of the wrapped text.
            NativeMethods.DrawText(hDC, msg, -1, ref rc, uFormat);

            // Adds up to 20 pixels of width and, below, up to 10 pixels of height, then clamps
            // both to the text limits.
            MsgOptDimensions.cx = rc.right + Math.Min(20, tm.tmAveCharWidth);
            MsgOptDimensions.cx = Math.Min(MsgOptDimensions.cx, MsgMaxDimensions.cx);// maximum width of the line
            MsgOptDimensions.cx = Math.Max(MsgOptDimensions.cx, MsgMinDimensions.cx);// minimum width
            MsgOptDimensions.cy = rc.bottom + Math.Min(10, tm.tmInternalLeading);
            MsgOptDimensions.cy = Math.Min(MsgOptDimensions.cy, MsgMaxDimensions.cy);// maximum height
            MsgOptDimensions.cy = Math.Max(MsgOptDimensions.cy, MsgMinDimensions.cy);// minimum height
        }

        private void PostCalculateDimensions()// The third round: final calculation
        {
            // The text area is at least 100 pixels wide in the optimal size.
            DlgClientOptDimensions.cx = MsgPos.cx + Math.Max(100, MsgOptDimensions.cx) + hzt_RightMargin;

            ToolPos.cx = 0;
            TextInputPos.cx = MsgPos.cx;
            // The check box lines up with the text, except when there is an icon and no input box;
            // then it starts under the middle of the icon.
            if (IconSize.cx == 0 || TextInputDimensions.cx > 0 || TextInputDimensions.cy > 0)
            {
                ChkboxPos.cx = MsgPos.cx;
            }
            else
            {
                ChkboxPos.cx = hzt_LeftMargin + (int)(IconSize.cx * 0.5);
            }

            DlgClientOptDimensions.cx = Math.Max(DlgClientOptDimensions.cx,
                TextInputDimensions.cx + hzt_LeftMargin + (int)(IconSize.cx * 0.5) + hzt_RightMargin);

            // Any width beyond the maximum is taken off the input box.
            if (DlgClientOptDimensions.cx > DlgClientMaxDimensions.cx)
            {
                TextInputDimensions.cx -= (DlgClientOptDimensions.cx - DlgClientMaxDimensions.cx);
                DlgClientOptDimensions.cx = DlgClientMaxDimensions.cx;
            }

            // optimal client window height
            DlgClientOptDimensions.cy = MsgPos.cy + Math.Max(50, MsgOptDimensions.cy) + TextInputDimensions.cy +
                vrt_ChkboxHeight + vrt_ToolHeight + vrt_MsgMarginBottom;

            // Lower controls are stacked upward from the bottom: button bar, then check box, then
            // input box.
            ToolPos.cy = DlgClientOptDimensions.cy - vrt_ToolHeight;// tool bar
            ChkboxPos.cy = ToolPos.cy - vrt_ChkboxHeight;// check box
            TextInputPos.cy = ChkboxPos.cy - TextInputDimensions.cy;
            // e.g. a 32 pixel icon gives a limit of 48; text 16 high moves down by 8, and the icon
            // loses its earlier shift.
            if (MsgOptDimensions.cy < (int)(IconSize.cy * 1.5))// if the text is small, move it down beside the icon
            {
                MsgPos.cy = MsgPos.cy + (IconSize.cy - MsgOptDimensions.cy) / 2;
                IconPos.cy = (IconPos.cy - vrt_IconShift);
            }
        }
    }
}
