/*
 * Drives the auxiliary controls (TextInput, CheckBox, HRefLabel, LabelCtrl) and the DlgButtons set
 * against dialogs from Dialog.Create, then reads the resulting windows back through native calls.
 * A control is configured through its Assign methods before InsertControl makes its window, so
 * captions, hrefs and positions must be set first. For buttons, LocateButtons binds the dialog's
 * existing buttons to slots before any Assign call. The Set, Create and Enable calls then push the
 * stored values onto those windows.
 */
using System;
using Xunit;
using XMsgLib.Dlg.DlgClasses;
using static XMsgLib.Dlg.DlgClasses.NativeMethods;

namespace XMsgLib.Tests
{
    /// <summary>Auxiliary controls and buttons.</summary>
    public class ControlTests
    {
        /// <summary>
        /// Reads the screen rectangle, so a width is right minus left and a position is in screen
        /// coordinates, not relative to the dialog.
        /// </summary>
        private static RECT Rect(IntPtr hwnd)
        {
            var rect = new RECT();
            GetWindowRect(hwnd, ref rect);
            return rect;
        }

        [Fact]
        public void AuxiliaryControlsAreMadeSizedToTheirCaptions()
        {
            IntPtr dlg = Dialog.Create(1);
            var input = new TextInput();
            input.ctrlactive = true;
            input.AssignCaption("Your answer:");
            input.textbox.defaultvalue = "none";
            input.textbox.r.right = 120;
            input.textbox.r.bottom = 22;
            input.InsertControl(dlg);
            var check = new CheckBox();
            check.AssignCtrlCaption("Do not show again");
            check.InsertControl(dlg);
            var link = new HRefLabel();
            link.AssignCtrlCaption("More on the web");
            link.AssignCtrlHref("http://help.example/more");
            link.AssignCtrlPosition(10, 40);
            link.InsertControl(dlg);

            Assert.Equal("Your answer:", Dialog.Text(input.labelctrl.hwnd));
            // The label window is exactly as wide as the caption width kept in labelctrl.r.right.
            Assert.Equal(input.labelctrl.r.right, Rect(input.labelctrl.hwnd).right - Rect(input.labelctrl.hwnd).left);
            // A loose check that r.right follows the text: the twelve-character label is wider
            // than half of the seventeen-character check box caption.
            Assert.True(input.labelctrl.r.right > check.r.right / 2);
            Assert.Equal("none", Dialog.Text(input.textbox.hwnd));
            // The text box keeps the 120-pixel width set in textbox.r.right before insertion.
            Assert.Equal(120, Rect(input.textbox.hwnd).right - Rect(input.textbox.hwnd).left);
            // The check box window is its caption width plus twice the menu check-mark size, which
            // leaves room for the box beside the text.
            Assert.Equal(check.r.right + 2 * GetSystemMetrics(SM_CYMENUCHECK), Rect(check.hwnd).right - Rect(check.hwnd).left);
            // The position is relative to the dialog: a dialog at 100,100 plus 10,40 gives screen
            // 110,140.
            Assert.Equal(new[] { 110, 140 }, new[] { Rect(link.hwnd).left, Rect(link.hwnd).top });

            // typed text is kept by SaveInputValue
            SetWindowLong(input.textbox.hwnd, Dialog.GWL_ID, new IntPtr(77));
            // Giving the text box control id 77 lets SetDlgItemText reach it through the dialog,
            // as typed input would. SaveInputValue then copies the window text into customcaption.
            SetDlgItemText(dlg, 77, "forty-two");
            input.SaveInputValue();
            Assert.Equal("forty-two", input.textbox.customcaption);

            // a check box click toggles checkstate
            Assert.True(check.CtrlClickProcessed(check.ctrlid, check.hwnd));
            Assert.True(check.checkstate);

            // the link: hand cursor, notify style, its href as tooltip, a click opens it
            Assert.NotEqual(IntPtr.Zero, link.hcursor);
            // SS_NOTIFY must be set for a static control to send click notifications to its
            // dialog.
            Assert.NotEqual(0, GetWindowLong(link.hwnd, GWL_STYLE) & (int)SS_NOTIFY);
            link.CreateTooltip();
            // The href doubles as tooltip text, so CreateTooltip produces a tooltip window.
            Assert.True(WindowExists(link.tt_hwnd));
            bool clicked = false;
            // NativeOutput redirects file descriptor 1 while the click runs and captures the open
            // line the native layer writes. The lambda stores the click result in clicked.
            string output = Dialog.NativeOutput(() => clicked = link.CtrlClickProcessed(0, link.hwnd));
            Assert.True(clicked);
            Assert.Contains("open http://help.example/more", output);
            DestroyWindow(dlg);
        }

        [Fact]
        public void OnlyAClickOnTheControlCountsAndTheStartStateIsSet()
        {
            IntPtr dlg = Dialog.Create();
            var check = new CheckBox();
            check.checkstate = true;
            check.AssignCtrlCaption("Remember");
            check.InsertControl(dlg);
            // BM_GETCHECK answers 1 (BST_CHECKED), so InsertControl applied the checkstate that
            // was set before it.
            Assert.Equal(new IntPtr(1), SendMessage(check.hwnd, Dialog.BM_GETCHECK, IntPtr.Zero, IntPtr.Zero));
            // The high word is the notification code. 6 << 16 carries code 6, not BN_CLICKED (0),
            // so the click is refused and checkstate is untouched.
            Assert.False(check.CtrlClickProcessed(6 << 16, check.hwnd)); // another notification
            // A click-coded message from a window other than the check box is refused as well.
            Assert.False(check.CtrlClickProcessed(0, dlg));                // another window
            Assert.True(check.checkstate);
            // Two accepted clicks flip checkstate from true to false and back, so it ends true.
            Assert.True(check.CtrlClickProcessed(0, check.hwnd));
            Assert.True(check.CtrlClickProcessed(0, check.hwnd));
            Assert.True(check.checkstate);
            DestroyWindow(dlg);
        }

        [Fact]
        public void ABlankHrefClearsTheLinkItsTooltipAndCursor()
        {
            var link = new HRefLabel();
            link.AssignCtrlHref("http://help.example/");
            // The cursor handle is kept so the test can show later that clearing the href did not
            // destroy it.
            IntPtr cursor = link.hcursor;
            link.AssignCtrlHref("   ");
            // A whitespace-only href is stored as empty, and the tooltip text and cursor are
            // cleared with it.
            Assert.Equal("", link.href);
            Assert.Equal("", link.tt_text);
            Assert.Equal(IntPtr.Zero, link.hcursor);
            // DestroyCursor succeeds, so the handle was still valid after hcursor was cleared.
            Assert.True(DestroyCursor(cursor)); // shared, so still alive
        }

        [Fact]
        public void AnEmptyCaptionMakesNoControl()
        {
            IntPtr dlg = Dialog.Create();
            var label = new LabelCtrl();
            // A LabelCtrl with no caption gets no window.
            label.InsertControl(dlg);
            var input = new TextInput();
            input.AssignCaption("Name:");
            // Unlike the first test, ctrlactive is left unset here, and neither the label nor the
            // text box gets a window despite the caption.
            input.InsertControl(dlg);
            Assert.Equal(IntPtr.Zero, label.hwnd);
            Assert.Equal(IntPtr.Zero, input.labelctrl.hwnd);
            Assert.Equal(IntPtr.Zero, input.textbox.hwnd);
            DestroyWindow(dlg);
        }

        // The message box's buttons, found in its dialog.
        private static DlgButtons Located(IntPtr dlg)
        {
            // There is one slot per button type. In these tests, slot i takes the dialog's button
            // whose id is i + 1.
            var buttons = new DlgButtons(FixedValues.BUTTON_TYPE_COUNT);
            buttons.LocateButtons(dlg);
            return buttons;
        }

        [Fact]
        public void DlgButtonsSetsUpLocatesMeasuresInsertsAndMovesButtons()
        {
            // Buttons with ids 1, 2 and 9 sit at x 20, 105 and 190, each 75 wide and 23 tall.
            IntPtr dlg = Dialog.Create(1, 2, 9);
            DlgButtons buttons = Located(dlg);
            buttons.AssignButtonCaption(0, "Go");
            // An empty caption leaves the button's original text, as the Button2 check below
            // shows.
            buttons.AssignButtonCaption(1, "");
            buttons.AssignButtonToolTip(1, "Stops it");
            IntPtr hfont = buttons.AssignButtonFont(0, "Arial", 10, 0, 1, 0, 0, 0);
            buttons.AssignButtonEnabled(1, false);
            // Aux captions are only stored here; the aux window appears when InsertAuxButtons
            // runs.
            buttons.AssignButtonCaption(NativeMethods.MbButtonAUX1, "More");
            buttons.SetButtonCaptions();
            buttons.SetButtonFonts();
            buttons.CreateTooltips();
            buttons.EnableButtons();

            MsgboxButton ok = buttons.dlgbutton[0], cancel = buttons.dlgbutton[1], help = buttons.dlgbutton[8];
            Assert.Equal(new[] { 1, 2, 9 }, new[] { GetDlgCtrlID(ok.hwnd), GetDlgCtrlID(cancel.hwnd), GetDlgCtrlID(help.hwnd) });
            Assert.Equal(new[] { "Go", "Button2" }, new[] { Dialog.Text(ok.hwnd), Dialog.Text(cancel.hwnd) });
            Assert.Equal(hfont, SendMessage(ok.hwnd, Dialog.WM_GETFONT, IntPtr.Zero, IntPtr.Zero));
            Assert.True(WindowExists(cancel.tt_hwnd));
            // Only a button with tooltip text gets a tooltip window.
            Assert.False(WindowExists(ok.tt_hwnd));
            Assert.True(Dialog.Enabled(ok.hwnd));
            Assert.False(Dialog.Enabled(cancel.hwnd));

            // Slot 8 (id 9) is the rightmost located button.
            Assert.Equal(8, buttons.GetRightButtonId());
            // The standard height is one more than the 23-pixel button height.
            Assert.Equal(24, buttons.GetStdHeight());
            // The span runs from the first button's left edge (20) to the third's right edge (190
            // + 75 = 265), minus the 20 start, plus one: 246.
            Assert.Equal(20 + 85 * 2 + 75 - 20 + 1, buttons.GetStdWidth());
            // With one aux button, the aux width is its measured width, 76 here, plus the spacing.
            Assert.Equal(76 + NativeMethods.MbButtonSpacingX, buttons.GetAuxWidth());
            // The total width adds the aux width, two scroll-arrow widths and the standard span.
            Assert.Equal(buttons.GetAuxWidth() + 2 * GetSystemMetrics(SM_CXHSCROLL) + buttons.GetStdWidth(), buttons.GetAllWidth());

            buttons.MoveButtons(5, 60);
            // The first button's x moves from 20 by the offset of 5 to 25, and its y becomes 60.
            Assert.Equal(new[] { 25, 60 }, new[] { ok.parentpos.x, ok.parentpos.y });
            buttons.InsertAuxButtons();
            MsgboxButton more = buttons.dlgbutton[NativeMethods.MbButtonAUX1];
            // The first aux slot gets control id 12. The next slot gets 13, as the last test
            // shows.
            Assert.Equal(12, GetDlgCtrlID(more.hwnd));
            Assert.Equal("More", Dialog.Text(more.hwnd));
            // Aux buttons start at the left margin, on the same row as the standard buttons.
            Assert.Equal(new[] { NativeMethods.MbButtonMarginX, 60 }, new[] { more.parentpos.x, more.parentpos.y });
            // A click is answered with the aux button's id when both the id and the window match.
            Assert.Equal(12, buttons.AuxBtnClickProcessed(12, more.hwnd));
            DestroyWindow(dlg);
        }

        [Fact]
        public void AllDisabledTurnsTheFirstButtonOtherThanHelpBackOn()
        {
            // Ids 9, 2 and 4 fill slots 8, 1 and 3, and all three are then disabled.
            IntPtr dlg = Dialog.Create(9, 2, 4);
            DlgButtons buttons = Located(dlg);
            foreach (int i in new[] { 1, 3, 8 })
                buttons.AssignButtonEnabled(i, false);
            buttons.EnableButtons();
            // Help (slot 8) stays off even though it was created first. Slot 1, the lowest other
            // slot, is switched back on, and slot 3 stays off.
            Assert.False(Dialog.Enabled(buttons.dlgbutton[8].hwnd));
            Assert.True(Dialog.Enabled(buttons.dlgbutton[1].hwnd));
            Assert.False(Dialog.Enabled(buttons.dlgbutton[3].hwnd));
            DestroyWindow(dlg);
        }

        [Fact]
        public void OnlyAnAuxiliaryButtonsClickIsTold()
        {
            IntPtr dlg = Dialog.Create(1, 2);
            DlgButtons buttons = Located(dlg);
            buttons.AssignButtonCaption(NativeMethods.MbButtonAUX1 + 1, "Extra");
            buttons.InsertAuxButtons();
            IntPtr extra = buttons.dlgbutton[NativeMethods.MbButtonAUX1 + 1].hwnd;
            // The answer is 13 for the second aux slot. It is 0 for a standard id, for an aux id
            // on a standard button's window, and for an id that no aux button has.
            Assert.Equal(13, buttons.AuxBtnClickProcessed(13, extra));
            Assert.Equal(0, buttons.AuxBtnClickProcessed(1, buttons.dlgbutton[0].hwnd));
            Assert.Equal(0, buttons.AuxBtnClickProcessed(13, buttons.dlgbutton[0].hwnd));
            Assert.Equal(0, buttons.AuxBtnClickProcessed(15, extra));
            DestroyWindow(dlg);
        }
    }
}
