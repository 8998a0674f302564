/*
 * Checks how DlgDimensions sizes and places the message box parts, and how the font classes build
 * fonts. Layout feeds fixed part sizes into DlgDimensions: link 16, button 23, buttons 160 wide,
 * check box 16, and text input 200 by a given height. It then sets the monitor size and calls
 * CalculateDimensions with the default control font; every setter must come before that call. For
 * maxx and maxy, a negative value fixes the client size, a positive one caps it, and zero leaves
 * only the monitor limit.
 */
using System;
using Xunit;
using XMsgLib.Dlg.DlgClasses;
using static XMsgLib.Dlg.DlgClasses.NativeMethods;

namespace XMsgLib.Tests
{
    /// <summary>Layout and fonts.</summary>
    public class LayoutTests
    {
        private const string Short = "Saved.";
        private const string Long = "A much longer message that goes on and on, so that the dialog has to grow to hold it all, " +
            "with several sentences in it and more words than fit on one line.\nAnd a second paragraph.";

        // Lays out msg as the message box does: icon, link, buttons, check box and text input enabled.
        private static DlgDimensions Layout(string msg, int maxx, int maxy, int inputHeight = 40, int monitorx = 0, int monitory = 0)
        {
            IntPtr dlg = Dialog.Create(1);
            var window = new MsgboxBaseWindow();
            window.AssignHWnd(dlg);
            var font = new CtrlFont();
            var dim = new DlgDimensions();
            dim.EnableIcon(true);
            // The monitor work area is the default limit; the monitorx and monitory arguments
            // replace it.
            RECT work = window.monitorinfo.rcWork;
            dim.SetMonitorDimensions(monitorx != 0 ? monitorx : work.right, monitory != 0 ? monitory : work.bottom);
            dim.SetHRefCtrlHeight(16);
            dim.SetBtnHeight(23);
            dim.SetTotalBtnWidth(160);
            dim.SetChkboxHeight(16);
            dim.SetTextInputDimensions(200, inputHeight);
            dim.CalculateDimensions(msg, dlg, font.CreateCtrlFont(), maxx, maxy);
            DestroyWindow(dlg);
            return dim;
        }

        [Fact]
        public void LayoutFollowsTheMessageAndStacksTheParts()
        {
            DlgDimensions small = Layout(Short, 0, 0), big = Layout(Long, 0, 0);
            Assert.True(big.DlgClientOptDimensions.cx > small.DlgClientOptDimensions.cx);
            Assert.True(big.DlgClientOptDimensions.cy > small.DlgClientOptDimensions.cy);
            Assert.True(big.MsgOptDimensions.cy > small.MsgOptDimensions.cy);
            // icon, then the message beside it; tool bar, check box and text input upward from the bottom
            Assert.Equal(big.IconPos.cx + 32 + GetSystemMetrics(2), big.MsgPos.cx);
            Assert.Equal(big.DlgClientOptDimensions.cy - big.vrt_ToolHeight, big.ToolPos.cy);
            // Each part sits its own height above the next one: the check box 16 above the tool
            // row, and the text input 40 above the check box.
            Assert.Equal(big.ToolPos.cy - 16, big.ChkboxPos.cy);
            Assert.Equal(big.ChkboxPos.cy - 40, big.TextInputPos.cy);
            // The text input lines up with the left edge of the message text.
            Assert.Equal(big.MsgPos.cx, big.TextInputPos.cx);
        }

        [Fact]
        public void LimitsFixOrCapTheSize()
        {
            // A maxx of -300 fixes the width even for the long message.
            Assert.Equal(300, Layout(Long, -300, 0).DlgClientOptDimensions.cx);
            DlgDimensions fixedSize = Layout(Short, -500, -260);
            Assert.Equal(500, fixedSize.DlgClientOptDimensions.cx);
            Assert.Equal(260, fixedSize.DlgClientOptDimensions.cy);
            Assert.Equal(300, Layout(Long, 300, 0).DlgClientOptDimensions.cx);
            // On a 400 by 300 monitor, the width is capped at 80 percent, which is 320.
            Assert.Equal((int)(400 * 0.8), Layout(Long, 0, 0, 40, 400, 300).DlgClientOptDimensions.cx);
        }

        [Fact]
        public void TextInputShrinksWhenTheContentDoesNotFit()
        {
            DlgDimensions roomy = Layout(Short, 0, 0, 100), tight = Layout(Short, 0, 150, 100);
            // overflow is how far the unlimited minimum height exceeds the limit of 150.
            int overflow = roomy.DlgClientMinDimensions.cy - 150;
            Assert.True(overflow > 16);
            // The text input absorbs all of the overflow: for example, an overflow of 30 leaves
            // 100 - 30 = 70.
            Assert.Equal(100 - overflow, tight.TextInputDimensions.cy);
            Assert.Equal(150, tight.DlgClientMinDimensions.cy);
            // an overflow larger than the box leaves it no height, not a negative one
            Assert.Equal(0, Layout(Short, 0, 100, 30).TextInputDimensions.cy);
        }

        [Fact]
        public void AShortMessageIsCentredBesideTheIcon()
        {
            DlgDimensions small = Layout(Short, 0, 0), big = Layout(Long, 0, 0);
            // A message shorter than 48 pixels is centred on the 32-pixel icon. A message 16
            // pixels tall starts (32 - 16) / 2 = 8 below where the long text starts.
            Assert.True(small.MsgOptDimensions.cy < 48);
            Assert.Equal(big.MsgPos.cy + (32 - small.MsgOptDimensions.cy) / 2, small.MsgPos.cy);
            Assert.Equal(big.MsgPos.cy, small.IconPos.cy);
            // For the long message the roles swap: the text keeps the top position and the icon is
            // placed lower.
            Assert.True(big.IconPos.cy > big.MsgPos.cy);
        }

        private static TEXTMETRIC Metrics(IntPtr hfont)
        {
            // A memory DC is enough to select the font and read its metrics.
            IntPtr hdc = CreateCompatibleDC(IntPtr.Zero);
            SelectObject(hdc, hfont);
            TEXTMETRIC tm;
            GetTextMetrics(hdc, out tm);
            DeleteDC(hdc);
            return tm;
        }

        [Fact]
        public void AssignCtrlFontBuildsTheFontAndSetWindowFontAppliesIt()
        {
            IntPtr dlg = Dialog.Create();
            var ctrl = new MsgboxChildWindow();
            ctrl.AssignHWnd(Dialog.Child(dlg, "STATIC", "Text", 5, 0, 0, 50, 20));
            IntPtr hfont = ctrl.AssignCtrlFont("Arial", 12, 1, 1, 1, 1, 0);
            ctrl.SetWindowFont();
            Assert.Equal(hfont, SendMessage(ctrl.hwnd, Dialog.WM_GETFONT, IntPtr.Zero, IntPtr.Zero));
            TEXTMETRIC tm = Metrics(hfont);
            // The em height is the cell height minus the internal leading: 12 points × 96 / 72 =
            // 16 pixels.
            Assert.Equal(16, tm.tmHeight - tm.tmInternalLeading); // 12 points at 96 DPI
            Assert.Equal(FW_BOLD, tm.tmWeight);
            // The four 1 arguments come back as bold, italic, underline and strike-out, and the
            // final 0 as character set 0.
            Assert.Equal(new byte[] { 1, 1, 1, 0 }, new[] { tm.tmItalic, tm.tmUnderlined, tm.tmStruckOut, tm.tmCharSet });
            DestroyWindow(dlg);
        }

        [Fact]
        public void UnsetFieldsKeepTheSystemMessageFontAndOnlyOneHandleIsOwned()
        {
            var font = new CtrlFont();
            IntPtr first = font.CreateCtrlFont();
            TEXTMETRIC tm = Metrics(first);
            // 12 pixels is 9 points at 96 DPI, the size of the system message font.
            Assert.Equal(12, tm.tmHeight - tm.tmInternalLeading);
            Assert.Equal(FW_NORMAL, tm.tmWeight);
            Assert.Equal(0, tm.tmItalic);
            Assert.Equal(DEFAULT_CHARSET, tm.tmCharSet);
            IntPtr second = font.CreateCtrlFont();
            // The second CreateCtrlFont deleted the first handle, so deleting it again fails.
            Assert.False(DeleteObject(first));
            font.Dispose();
            // Dispose deletes the remaining handle.
            Assert.False(DeleteObject(second));
        }
    }
}
