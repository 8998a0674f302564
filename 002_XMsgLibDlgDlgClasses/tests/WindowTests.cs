/*
 * xUnit tests that drive the window wrappers against real Win32 windows and check what the
 * wrappers read back after each call. Three of the four tests build a dialog with the Dialog
 * helper, wrap it or its children, and destroy it at the end. The other test only checks that the
 * position and return records clear their fields.
 */
using System;
using Xunit;
using XMsgLib.Dlg.DlgClasses;
using static XMsgLib.Dlg.DlgClasses.NativeMethods;

namespace XMsgLib.Tests
{
    /// <summary>Windows and static windows.</summary>
    public class WindowTests
    {
        [Fact]
        public void MsgboxBaseWindowReadsAndPlacesAWindow()
        {
            IntPtr dlg = Dialog.Create();
            var window = new MsgboxBaseWindow();
            // The child sits at 30,40 inside the dialog. The asserted rect is that place shifted
            // by 100 on both axes, so rect holds screen coordinates while parentpos keeps the
            // offset within the parent.
            window.AssignHWnd(Dialog.Child(dlg, "STATIC", "Message text", 0, 30, 40, 120, 50));
            Assert.Equal(dlg, window.hParent);
            Assert.Equal("Message text", window.windowtext);
            Assert.Equal(new[] { 130, 140, 250, 190 }, new[] { window.rect.left, window.rect.top, window.rect.right, window.rect.bottom });
            Assert.Equal(new[] { 30, 40 }, new[] { window.parentpos.x, window.parentpos.y });
            // Sizes count inclusively: 250 - 130 + 1 gives 121, and 190 - 140 + 1 gives 51.
            Assert.Equal(new[] { 121, 51, 121, 51 }, new[] { window.GetWidth(), window.GetHeight(), window.GetClientWidth(), window.GetClientHeight() });
            Assert.Equal(@"\\.\DISPLAY1", window.monitorinfo.szDeviceName);
            // Index 0 is the primary screen width, so the monitor's right edge equals it.
            Assert.Equal(GetSystemMetrics(0), window.monitorinfo.rcMonitor.right);

            var dialog = new MsgboxBaseWindow();
            dialog.AssignHWnd(dlg);
            dialog.PositionWindow(200, 150, 400, 300, SWP_NOZORDER, 1);
            // The width is 401 for a 400 span, the same inclusive count as above.
            Assert.Equal(new[] { 200, 150, 401 }, new[] { dialog.rect.left, dialog.rect.top, dialog.GetWidth() });
            window.RequeryWindow();
            // The child's 30 offset plus the dialog's new left of 200 gives 230.
            Assert.Equal(230, window.rect.left);
            // on a monitor placed right of the first one, the place is taken from that monitor
            Environment.SetEnvironmentVariable("WIN32_SCREEN", "1024x768+1024+0");
            // The finally block clears the variable even if placement throws, so later tests see
            // the default screen.
            try { dialog.PositionWindow(200, 150, 400, 300, SWP_NOZORDER, 1); }
            finally { Environment.SetEnvironmentVariable("WIN32_SCREEN", null); }
            // 1224 is the monitor's left of 1024 plus the requested 200.
            Assert.Equal(1224, dialog.rect.left);

            // A zero handle clears hwnd, and windowtext becomes empty rather than null.
            window.AssignHWnd(IntPtr.Zero);
            Assert.Equal(IntPtr.Zero, window.hwnd);
            Assert.Equal("", window.windowtext);
            DestroyWindow(dlg);
        }

        [Fact]
        public void DlgPositionAndDlgReturnResetTheirRecords()
        {
            var position = new DlgPosition();
            position.isuserdefined = 1;
            position.position = new POINT(5, 6);
            position.align = new POINT(1, 2);
            position.maxdim = new POINT(300, 200);
            // Only maxdim is zeroed; position and isuserdefined keep their values.
            position.ResetMaxSize();
            Assert.Equal(new[] { 0, 0, 5, 1 }, new[] { position.maxdim.x, position.maxdim.y, position.position.x, position.isuserdefined });
            position.ResetPosition();
            Assert.Equal(new[] { 0, 0, 0, 0, 0 }, new[] { position.isuserdefined, position.position.x, position.position.y, position.align.x, position.align.y });

            var result = new DlgReturn { returnedvalue = 2, elapsedtime = 1500, closedontimeout = true, auxctnctrlid = 12 };
            result.ResetObject();
            Assert.Equal(new long[] { 0, 0, 0 }, new long[] { result.returnedvalue, result.elapsedtime, result.auxctnctrlid });
            Assert.False(result.closedontimeout);
        }

        [Fact]
        public void StaticWindowsAreCreatedWithTheirIdAndDestroyed()
        {
            IntPtr dlg = Dialog.Create();
            var statics = new DlgStaticWindows(FixedValues.STW_COUNT);
            MsgboxStaticWindow msg = statics.stw[FixedValues.STW_MSG], icon = statics.stw[FixedValues.STW_ICON];
            // The second argument becomes the control ID, and true adds SS_NOTIFY to the style, as
            // the asserts below check.
            msg.CreateWindowInternally(dlg, 0x10, true);
            icon.CreateWindowInternally(dlg, 0x14, false);
            Assert.Equal(msg.hwnd, GetDlgItem(dlg, 0x10));
            Assert.Equal(0x14, GetDlgCtrlID(icon.hwnd));
            Assert.NotEqual(0, GetWindowLong(msg.hwnd, GWL_STYLE) & (int)SS_NOTIFY);
            Assert.Equal(0, GetWindowLong(icon.hwnd, GWL_STYLE) & (int)SS_NOTIFY);
            IntPtr made = msg.hwnd;
            // Windows the wrapper created are destroyed, and both createdinternally and hwnd are
            // cleared.
            statics.DestroyStaticWindows();
            Assert.False(WindowExists(made));
            Assert.False(msg.createdinternally);
            Assert.Equal(IntPtr.Zero, msg.hwnd);
            DestroyWindow(dlg);
        }

        [Fact]
        public void AnAdoptedWindowIsLeftAlone()
        {
            IntPtr dlg = Dialog.Create();
            IntPtr adopted = Dialog.Child(dlg, "STATIC", "Mine", 0x11, 0, 0, 10, 10);
            var statics = new DlgStaticWindows(FixedValues.STW_COUNT);
            statics.stw[FixedValues.STW_FOOTER].AssignHWnd(adopted);
            // A window given through AssignHWnd survives Dispose; destroying the dialog removes
            // it.
            statics.Dispose();
            Assert.True(WindowExists(adopted));
            DestroyWindow(dlg);
        }
    }
}
